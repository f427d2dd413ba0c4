' Computes, for the joint between two component segments, a pair of offsets and the cut angles at
' the meeting ends. When a line is involved, GetSettings first takes a joint angle from seg1's
' joinery start or end angle, depending on whether the two facing points meet within 1/32 on each
' axis. It then branches on both orientations, an angle band around PI/2 and the segment types to
' pick a ConstructionType from CSettings and fill the two slots from O values or O plus T sums.
' Last it writes cut angles onto the segments, using GetConnectionLoc when a line meets an arc,
' and returns the offsets.
Imports System.Math

Imports ZALDETIA.Framework.ObjectModel

Partial Public Class GP12 : Inherits clsGrillePattern
    ''' <summary>
    ''' Returns a two-element array: slot 0 is the offset for oCompSeg1 and slot 1 the offset for
    ''' oCompSeg2, each taken from CSettings as an O value or an O plus T sum. Any branch that
    ''' writes nothing leaves 0 in a slot. The segments are passed ByRef because their cut angles
    ''' are written at the end, while CSettings is only read. oCompSeg1First matters only when one
    ''' segment is a line and the other is not, where it decides whether the line is handled
    ''' reversed.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByRef CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        ' angle is the joint angle in radians that drives the band tests below and the final cut
        ' angles. Its first value is set only when at least one segment is a line; when both are
        ' arcs it keeps its Double default of 0, so the band tests treat it as below PI/2 and the
        ' tests against PI fail.
        Dim angle, X, Y As Double
        ' Bracketed because CType is a VB keyword. It holds the construction chosen for the
        ' current case and is read again by the cut-angle step; paths that never assign it leave
        ' it at its default zero value.
        Dim [CType] As ConstructionType
        ' Details(1) declares indexes 0 and 1, so the array always has two elements, both starting
        ' at 0.
        Dim Details(1) As Single

        ' Or evaluates both sides, so both SegmentType properties are read. This block finds the
        ' start of seg1 and the end of seg2 to learn whether seg1 begins where seg2 ends, which
        ' picks the joinery angle used for the joint.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Or oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            ' One of them is rectilinear
            Dim pt1X, pt1Y As Double
            ' For a line, the point on seg1 is its start.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                ' Seg1 is rectilinear
                pt1X = oCompSeg1.LineSeg.StartX
                pt1Y = oCompSeg1.LineSeg.StartY
            Else
                ' Seg1 is circular
                angle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                ' For an arc, the point lies at the angle StartAngle + EndAngle, turned into
                ' coordinates with Cos and Sin about CenterX, CenterY; angle is only scratch here
                ' and is overwritten below. Example: center (0,0), radius 10, StartAngle 0 and
                ' EndAngle PI/2 give the point (0,10), within rounding.
                pt1X = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Cos(angle)
                pt1Y = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Sin(angle)
            End If
            ' For a line, seg2 contributes its end point, so the test below asks whether seg1
            ' starts where seg2 ends.
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                X = oCompSeg2.LineSeg.EndX
                Y = oCompSeg2.LineSeg.EndY
            Else
                ' Seg2 is a circular
                angle = oCompSeg2.RadSeg.StartAngle
                ' The arc point for seg2 is at StartAngle alone, unlike seg1's, which adds
                ' EndAngle.
                X = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Cos(angle)
                Y = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Sin(angle)
            End If

            ' A strict box test with a 1/32 half-width on each axis, not a distance. Example: pt1
            ' (10, 5) against (10.02, 5) passes, so the joint uses seg1's JoineryStartAngle; a gap
            ' of 0.05 on either axis fails and JoineryEndAngle is used. A gap of exactly 1/32 also
            ' fails, because both comparisons are strict.
            If pt1X + 1 / 32 > X And pt1X - 1 / 32 < X And pt1Y + 1 / 32 > Y And pt1Y - 1 / 32 < Y Then
                ' Polygon point clip NOT polygon post miter
                angle = oCompSeg1.JoineryStartAngle
            Else
                ' When the points do not meet, the joint is taken at seg1's other end and its end
                ' joinery angle is used.
                angle = oCompSeg1.JoineryEndAngle
            End If

        ElseIf oCompSeg1.Seg.SegmentType <> SegmentTypes.Line AndAlso oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            ' Seg1 is radial and Seg2 is rectilinear
        End If

        ' When either orientation is None, both slots get SillO and [CType] stays at its default,
        ' which the cut-angle step below still reads.
        If oCompSeg1.Orientation = CSOrientation.None Or oCompSeg2.Orientation = CSOrientation.None Then
            ' one of them has no orientation
            Details(0) = CSettings.SillO
            Details(1) = CSettings.SillO
        Else
            ' none of them have no orientation

            Select Case oCompSeg1.Orientation
                ' The outer dispatch is on seg1's orientation and the inner one on seg2's. The
                ' same pair in the other order lands in a different branch, where slot 0 still
                ' belongs to seg1. Orientation pairs with no matching Case or with an empty Case
                ' leave both slots 0.
                Case CSOrientation.Sill
                    Select Case oCompSeg2.Orientation
                        ' Sill meeting sill assigns nothing, so both slots stay 0 and [CType]
                        ' keeps its default.
                        Case CSOrientation.Sill

                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            ' The band test accepts angle strictly between PI/2 - 1/32 and PI/2 +
                            ' 1/32, about 1.5395 to 1.6020 radians. Example: a joinery angle of
                            ' 1.57 counts as a post and uses RectSill; 1.65 lies above the band
                            ' and goes to PolyParaSill; 1.2 lies below it and goes to
                            ' PolyPointSill.
                            If angle + 1 / 32 > PI / 2 And angle - 1 / 32 < PI / 2 Then
                                ' Angle is a post
                                [CType] = CSettings.RectSill
                                ' SillO is written before the Select, so with a LapHeadThrough
                                ' setting, whose Case is empty, slot 0 still returns SillO while
                                ' slot 1 stays 0.
                                Details(0) = CSettings.SillO
                                ' LapSideThrough gives the side only its O value, while
                                ' LapSillThrough and Miter add the side's T. Left or right values
                                ' follow seg2's orientation.
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO
                                        Else
                                            Details(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapHeadThrough
                                    Case ConstructionType.LapSillThrough, ConstructionType.Miter
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If

                                End Select
                            ElseIf angle > PI / 2 Then
                                ' Angle is polygon parallel sill
                                [CType] = CSettings.PolyParaSill
                                ' Above the band, slot 0 is SillO except for Miter, which adds
                                ' SillT. Slot 1 is the side O for LapSideThrough and the side O
                                ' plus T for LapSillThrough and Miter. LapHeadThrough writes
                                ' neither slot.
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        Details(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO
                                        Else
                                            Details(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        Details(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    ' VB Case blocks do not fall through, so this empty
                                    ' LapHeadThrough Case leaves both slots at 0 instead of
                                    ' running the Miter lines below it.
                                    Case ConstructionType.LapHeadThrough
                                    Case ConstructionType.Miter
                                        Details(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            Else
                                ' Angle is polygon post
                                [CType] = CSettings.PolyPointSill
                                ' Below the band, every filled case puts SillO + SillT in slot 0,
                                ' and only LapSideThrough gives the side just its O value.
                                ' Example: SillO 0.5, SillT 1, LeftSideO 0.25 and LeftSideT 1 on a
                                ' left side with Miter return {1.5, 1.25}.
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        Details(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO
                                        Else
                                            Details(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        Details(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    ' Empty, so LapHeadThrough leaves both slots 0 in this band.
                                    Case ConstructionType.LapHeadThrough
                                    Case ConstructionType.Miter
                                        Details(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' Sill meeting either step head assigns nothing.
                        Case CSOrientation.LeftStepHead

                        Case CSOrientation.RightStepHead
                        Case CSOrientation.Head
                            ' Two lines use the PolyPointSill setting, and any other mix uses
                            ' RadEyeSill. And evaluates both comparisons without short-circuiting.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ' Polygon Point End depends on opening or post
                                [CType] = CSettings.PolyPointSill
                            Else
                                ' Radial End depends on opening or post
                                [CType] = CSettings.RadEyeSill
                            End If
                            ' In every filled case slot 0 carries the full sill sum. The head slot
                            ' gets only HeadO for LapHeadThrough and HeadO + HeadT for
                            ' LapSillThrough and Miter.
                            Select Case [CType]
                                Case ConstructionType.LapHeadThrough
                                    Details(0) = CSettings.SillO + CSettings.SillT
                                    Details(1) = CSettings.HeadO
                                ' Empty, so a sill-head joint with LapSideThrough returns {0, 0}.
                                Case ConstructionType.LapSideThrough

                                Case ConstructionType.LapSillThrough
                                    Details(0) = CSettings.SillO + CSettings.SillT
                                    Details(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    Details(0) = CSettings.SillO + CSettings.SillT
                                    Details(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                    End Select

                ' Side first, sill second uses the same three bands as the sill-first branch. Here
                ' slot 0 holds the side value chosen by seg1's orientation and slot 1 the sill
                ' value.
                Case CSOrientation.LeftSide, CSOrientation.RightSide
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            ' Inside the band RectSill decides: LapSideThrough gives side O with
                            ' the sill sum, LapSillThrough gives the side sum with SillO alone,
                            ' and Miter gives both sums.
                            If angle + 1 / 32 > PI / 2 And angle - 1 / 32 < PI / 2 Then
                                ' Rectilinear Sill Post End
                                [CType] = CSettings.RectSill
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO
                                        Else
                                            Details(0) = CSettings.RightSideO
                                        End If
                                        Details(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.SillO
                                    ' Empty in every band of this branch, so LapHeadThrough leaves
                                    ' both slots 0 for side-sill joints.
                                    Case ConstructionType.LapHeadThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            ElseIf angle > PI / 2 Then
                                ' Polygon Parabolic Sill
                                [CType] = CSettings.PolyParaSill
                                ' Above the band, the PolyParaSill cases fill the slots exactly
                                ' like the RectSill cases above.
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO
                                        Else
                                            Details(0) = CSettings.RightSideO
                                        End If
                                        Details(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.SillO
                                    Case ConstructionType.LapHeadThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            Else
                                ' Polygon Post End Head Side
                                [CType] = CSettings.PolyPointSill
                                ' Below the band, LapSideThrough differs from the other two bands
                                ' by giving the side its O plus T sum instead of only O.
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.SillO
                                    Case ConstructionType.LapHeadThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            End If
                        ' Side meeting side assigns nothing.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide

                        Case CSOrientation.LeftStepHead
                            ' Exact equality of seg1's start with seg2's end, with no 1/32
                            ' tolerance, so points that differ only by rounding take the Else
                            ' branch.
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ' Coinciding points force a miter with both O values only, without
                                ' reading RectHead.
                                [CType] = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    Details(0) = CSettings.LeftSideO
                                Else
                                    Details(0) = CSettings.RightSideO
                                End If
                                Details(1) = CSettings.HeadO
                            Else
                                ' Otherwise RectHead decides: LapHeadThrough gives both O values,
                                ' LapSideThrough gives the side sum with HeadO, and Miter gives
                                ' both sums.
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO
                                        Else
                                            Details(0) = CSettings.RightSideO
                                        End If
                                        Details(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO
                                    ' LapSillThrough under RectHead writes nothing.
                                    Case ConstructionType.LapSillThrough

                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        Case CSOrientation.RightStepHead
                            ' Same exact-point test as for LeftStepHead. Here, though, the
                            ' coinciding case reads RectHead and the other case forces the miter
                            ' with O values.
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ' Rectilinear
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    ' Every filled RectHead case here gives the side its O plus T
                                    ' sum. Only the head slot changes: HeadO for LapHeadThrough,
                                    ' HeadO + HeadT for LapSideThrough and Miter.
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            Else
                                ' Opening
                                [CType] = ConstructionType.Miter
                                ' The forced miter here returns only O values: side O in slot 0
                                ' and HeadO in slot 1.
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    Details(0) = CSettings.LeftSideO
                                Else
                                    Details(0) = CSettings.RightSideO
                                End If
                                Details(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head
                            ' The rectangle-post case needs the angle in the band and both
                            ' segments to be lines. A band angle with an arc moves on to the next
                            ' tests, where an angle above PI/2 counts as above the band and one at
                            ' or below PI/2 counts as below it.
                            If angle + 1 / 32 > PI / 2 And angle - 1 / 32 < PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ' Rectangle Post Head Side
                                [CType] = CSettings.RectHead
                                ' LapHeadThrough gives both O values, LapSideThrough adds HeadT to
                                ' the head slot, and Miter adds T to both. LapSillThrough writes
                                ' nothing.
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        ' Left Side Thru Head
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO
                                        Else
                                            Details(0) = CSettings.RightSideO
                                        End If
                                        Details(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        ' Left Side Thru Side
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO
                                        Else
                                            Details(0) = CSettings.RightSideO
                                        End If
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough

                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            ElseIf angle > PI / 2 Then
                                ' Polygon Post Back Side
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                    ' Radial Back Side
                                    [CType] = CSettings.RadExtEyeSide
                                Else
                                    ' Polygon Post Back Side
                                    [CType] = CSettings.PolyTrapSSide
                                End If
                                ' The radial tests are grouped, so this reads: Seg1 or Seg2 radial,
                                ' and the angle within 1/32 of PI. Other radial joints above PI/2 keep
                                ' the RadExtEyeSide value just chosen.
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment) And angle + 1 / 32 > PI And angle - 1 / 32 < PI Then
                                    ' A near-straight joint that involves an arc is forced to a
                                    ' miter whatever RadExtEyeSide holds, and its slots come from
                                    ' the Side value worked out next.
                                    [CType] = ConstructionType.Miter
                                    Dim Side As Single
                                    ' Each side test needs seg1's orientation and a nonzero sum.
                                    ' When seg1 is a side whose own sum is 0, the general SideO +
                                    ' SideT is used instead. Example: RightSideO 0 and RightSideT
                                    ' 0 on a right side with SideO 0.25 and SideT 1 give Side =
                                    ' 1.25.
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide And CSettings.LeftSideO + CSettings.LeftSideT <> 0 Then
                                        Side = CSettings.LeftSideO + CSettings.LeftSideT
                                    ElseIf oCompSeg1.Orientation = CSOrientation.RightSide And CSettings.RightSideO + CSettings.RightSideT <> 0 Then
                                        Side = CSettings.RightSideO + CSettings.RightSideT
                                    Else
                                        Side = CSettings.SideO + CSettings.SideT
                                    End If
                                    ' Slot 0 gets the smaller of the side sum and the head sum,
                                    ' and slot 1 the head sum. Example: side 1.5 and head 1.75
                                    ' give {1.5, 1.75}; side 2 and head 1.75 give {1.75, 1.75}.
                                    ' Equal sums take the Else branch, which yields the same
                                    ' numbers.
                                    If CSettings.HeadO + CSettings.HeadT > Side Then
                                        Details(0) = Side
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    ' For joints above the band that are not forced to a miter:
                                    ' LapHeadThrough gives both O values, LapSideThrough adds
                                    ' HeadT, Miter adds both T values, and LapSillThrough writes
                                    ' nothing.
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                Details(0) = CSettings.LeftSideO
                                            Else
                                                Details(0) = CSettings.RightSideO
                                            End If
                                            Details(1) = CSettings.HeadO
                                        Case ConstructionType.LapSideThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                Details(0) = CSettings.LeftSideO
                                            Else
                                                Details(0) = CSettings.RightSideO
                                            End If
                                            Details(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Details(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If

                            Else
                                ' Quadrailia Eye Trap Side
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                    ' Spline
                                    [CType] = CSettings.RadQEyeTSide
                                Else
                                    ' Segment Side
                                    [CType] = CSettings.PolyTrapTSide
                                End If
                                ' Below the band, the side slot carries its O plus T sum in every
                                ' filled case. The head slot is HeadO for LapHeadThrough and HeadO
                                ' + HeadT for LapSideThrough and Miter.
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough

                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Details(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                    End Select

                ' Head first: slot 0 now holds head values and slot 1 the second segment's values.
                Case CSOrientation.Head

                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            ' The arc test comes before the angle band, so any head-sill joint
                            ' involving a radial segment uses RadEyeSill even when the angle lies
                            ' in the band.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                ' Radial
                                [CType] = CSettings.RadEyeSill
                            ElseIf angle + 1 / 32 > PI / 2 And angle - 1 / 32 < PI / 2 Then
                                ' Rectilinear
                                [CType] = CSettings.RectSill
                            Else
                                ' Polygon
                                [CType] = CSettings.PolyPointSill
                            End If
                            ' Slot 0 is HeadO + HeadT in every case, and only LapSillThrough drops
                            ' SillT from slot 1.
                            Select Case [CType]
                                Case ConstructionType.LapHeadThrough
                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                    Details(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSideThrough
                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                    Details(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                    Details(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                    Details(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            ' Slot 1 follows seg2's side orientation in this branch, except in the
                            ' radial Miter case below, which checks both segments.
                            If angle + 1 / 32 > PI / 2 And angle - 1 / 32 < PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ' Rectangle Head Side Post
                                [CType] = CSettings.RectHead
                                ' LapHeadThrough gives HeadO with the side sum, LapSideThrough
                                ' gives HeadO with side O, and Miter gives both sums.
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Details(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        Details(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO
                                        Else
                                            Details(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough

                                    Case ConstructionType.Miter
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            ElseIf angle > PI / 2 Then
                                ' Polygon Back Side
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                    ' Radial Back Side
                                    [CType] = CSettings.RadExtEyeSide
                                Else
                                    ' Polygon Post Back Side
                                    [CType] = CSettings.PolyTrapSSide
                                End If
                                ' The radial test is repeated so that arcs and plain lines fill
                                ' the slots differently within this same band.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then

                                    ' With an arc, the head slot carries HeadO + HeadT in every
                                    ' filled case. LapHeadThrough pairs it with the side sum and
                                    ' LapSideThrough with side O.
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            Details(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If

                                        Case ConstructionType.LapSideThrough
                                            Details(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Details(1) = CSettings.LeftSideO
                                            Else
                                                Details(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            ' For Miter, the side sum is chosen by either segment
                                            ' being LeftSide or RightSide, not only seg1, and a
                                            ' zero sum falls back to SideO + SideT. Unlike the
                                            ' side-first branch, the side sum is not compared with
                                            ' the head sum. Example: on a left side with LeftSideO
                                            ' 0, LeftSideT 0, SideO 0.25 and SideT 1, slot 1
                                            ' becomes 1.25.
                                            Dim Side As Single
                                            If (oCompSeg1.Orientation = CSOrientation.LeftSide Or oCompSeg2.Orientation = CSOrientation.LeftSide) And CSettings.LeftSideO + CSettings.LeftSideT <> 0 Then
                                                Side = CSettings.LeftSideO + CSettings.LeftSideT
                                            ElseIf (oCompSeg1.Orientation = CSOrientation.RightSide Or oCompSeg2.Orientation = CSOrientation.RightSide) And CSettings.RightSideO + CSettings.RightSideT <> 0 Then
                                                Side = CSettings.RightSideO + CSettings.RightSideT
                                            Else
                                                Side = CSettings.SideO + CSettings.SideT
                                            End If
                                            ' Slot 1 is written before slot 0 here; the order has
                                            ' no effect on the result.
                                            Details(1) = Side
                                            Details(0) = CSettings.HeadO + CSettings.HeadT

                                    End Select
                                    ' An exact comparison with PI, with no 1/32 band. It runs
                                    ' after the Select, so an exactly straight joint involving an
                                    ' arc overrides whichever case applied and returns the head
                                    ' sum in both slots.
                                    If angle = PI Then
                                        [CType] = ConstructionType.Miter
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        Details(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    ' Lines above the band: LapHeadThrough gives HeadO with the
                                    ' side sum, LapSideThrough gives HeadO with side O, and Miter
                                    ' gives both sums.
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            Details(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            Details(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Details(1) = CSettings.LeftSideO
                                            Else
                                                Details(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Details(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                End If
                            Else
                                ' Quadrailla Eye Trap Side
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                    ' Spline
                                    [CType] = CSettings.RadQEyeTSide
                                Else
                                    ' Segment Side
                                    [CType] = CSettings.PolyTrapTSide
                                End If
                                ' Below the band, the head slot is HeadO + HeadT in every filled
                                ' case. Slot 1 is the side sum, except for LapSideThrough, which
                                ' gives side O.
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If

                                    Case ConstructionType.LapSideThrough
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO
                                        Else
                                            Details(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        Case CSOrientation.LeftStepHead
                            ' A head meeting a step head is forced to a miter without reading
                            ' CSettings. Any arc gives both slots the head sum; two lines give
                            ' both slots HeadO.
                            [CType] = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                Details(0) = CSettings.HeadO + CSettings.HeadT
                                Details(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                Details(0) = CSettings.HeadO
                                Details(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.RightStepHead
                            [CType] = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                Details(0) = CSettings.HeadO + CSettings.HeadT
                                Details(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                Details(0) = CSettings.HeadO
                                Details(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head
                            ' And needs both segments to be arcs; the ElseIf further down handles
                            ' a single arc.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment And oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                ' Radial Head Side String
                                If oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then
                                    ' Point End
                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                    Details(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Arcs that do not meet end to start use RadGothicHead. That
                                    ' test is exact equality of seg1's StartAngle with seg2's
                                    ' StartAngle + EndAngle, or the reverse. In the point-end case
                                    ' above, [CType] is never assigned and keeps its default.
                                    [CType] = CSettings.RadGothicHead
                                    ' With LapHeadThrough, an arc as seg1 whose CenterX lies
                                    ' further right gets the head sum in both slots, and otherwise
                                    ' slot 1 drops to HeadO. Example: centers at X 10 and 4 give
                                    ' {HeadO + HeadT, HeadO + HeadT}, while 4 and 10, or equal
                                    ' centers, give {HeadO + HeadT, HeadO}.
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            ' Left Side Thru Head
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                Details(0) = CSettings.HeadO + CSettings.HeadT
                                                Details(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                Details(0) = CSettings.HeadO + CSettings.HeadT
                                                Details(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.Miter
                                            Details(0) = CSettings.HeadO + CSettings.HeadT
                                            Details(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
                                ' Radial Primary Cut
                                Details(0) = CSettings.HeadO + CSettings.HeadT
                                Details(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                ' Two lines where either one is exactly horizontal store the
                                ' PolyClipHead setting for the cut-angle step. The slots get the
                                ' head sum whatever that setting is.
                                If oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                    ' Polygon - Miter
                                    [CType] = CSettings.PolyClipHead
                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                    Details(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Polygon Point Head Side
                                    [CType] = CSettings.PolyPointHead
                                    ' Other line pairs read PolyPointHead. Only LapHeadThrough
                                    ' depends on geometry, and Miter gives the head sum in both
                                    ' slots.
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            ' Which line starts further left picks the joinery
                                            ' angle that is tested. Example: seg1 StartX 0, seg2
                                            ' StartX 5 and JoineryEndAngle 2.0, at least PI/2,
                                            ' give {HeadO, HeadO + HeadT}. With seg1 StartX 5,
                                            ' seg2 StartX 0 and JoineryStartAngle 1.0 the result
                                            ' is {HeadO + HeadT, HeadO}.
                                            If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                                If oCompSeg1.JoineryEndAngle >= PI / 2 Then
                                                    Details(0) = CSettings.HeadO
                                                    Details(1) = CSettings.HeadO + CSettings.HeadT
                                                Else
                                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                                    Details(1) = CSettings.HeadO + CSettings.HeadT
                                                End If
                                            Else
                                                If oCompSeg1.JoineryStartAngle >= PI / 2 Then
                                                    Details(0) = CSettings.HeadO
                                                    Details(1) = CSettings.HeadO
                                                Else
                                                    Details(0) = CSettings.HeadO + CSettings.HeadT
                                                    Details(1) = CSettings.HeadO
                                                End If
                                            End If

                                        ' LapSideThrough and LapSillThrough assign nothing, so
                                        ' both slots stay 0 for this line head joint.
                                        Case ConstructionType.LapSideThrough

                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Details(0) = CSettings.HeadO + CSettings.HeadT
                                            Details(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            End If
                    End Select

                Case CSOrientation.LeftStepHead
                    ' A left step head as seg1 fills slots only for a LeftSide or Head seg2; other
                    ' orientations assign nothing.
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                        Case CSOrientation.LeftSide
                            ' An exact match of seg1's start with seg2's end uses RectHead.
                            ' Otherwise the joint is forced to a miter with the O values HeadO and
                            ' LeftSideO.
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ' Rectilinear
                                [CType] = CSettings.RectHead
                                ' LapHeadThrough gives HeadO with the LeftSide sum, LapSideThrough
                                ' gives the head sum with LeftSideO, Miter gives both sums, and
                                ' LapSillThrough writes nothing.
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Details(0) = CSettings.HeadO
                                        Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        Details(1) = CSettings.LeftSideO
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        Details(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                End Select
                            Else
                                ' Polygon
                                [CType] = ConstructionType.Miter
                                ' A left step head that does not meet the left side at that exact
                                ' point returns only O values.
                                Details(0) = CSettings.HeadO
                                Details(1) = CSettings.LeftSideO

                            End If
                        Case CSOrientation.RightSide
                        ' RightSide and both step heads under a left step head assign nothing.
                        Case CSOrientation.LeftStepHead
                        Case CSOrientation.RightStepHead
                        ' A step head against a head is forced to a miter with HeadO in both slots
                        ' and no geometry test.
                        Case CSOrientation.Head
                            ' Polygon
                            [CType] = ConstructionType.Miter
                            Details(0) = CSettings.HeadO
                            Details(1) = CSettings.HeadO
                    End Select
                Case CSOrientation.RightStepHead
                    ' A right step head as seg1 fills slots only for RightSide and Head. Here the
                    ' exact-match test leads to the forced miter and its absence to RectHead, the
                    ' opposite of the left step head branch.
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                        Case CSOrientation.LeftSide
                        Case CSOrientation.RightSide
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ' Rectangle Intersecting
                                [CType] = ConstructionType.Miter
                                Details(0) = CSettings.HeadO
                                Details(1) = CSettings.RightSideO
                            Else
                                ' Polygon Post Intersecting
                                [CType] = CSettings.RectHead
                                ' LapHeadThrough gives HeadO with the RightSide sum,
                                ' LapSideThrough gives HeadO with RightSideO, and Miter gives both
                                ' sums. Any other setting writes nothing.
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Details(0) = CSettings.HeadO
                                        Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSideThrough
                                        Details(0) = CSettings.HeadO
                                        Details(1) = CSettings.RightSideO
                                    Case ConstructionType.Miter
                                        Details(0) = CSettings.HeadO + CSettings.HeadT
                                        Details(1) = CSettings.RightSideO + CSettings.RightSideT
                                End Select
                            End If
                        Case CSOrientation.LeftStepHead
                        Case CSOrientation.RightStepHead
                        Case CSOrientation.Head
                            ' Polygon Post Intersection
                            [CType] = ConstructionType.Miter
                            Details(0) = CSettings.HeadO
                            Details(1) = CSettings.HeadO
                    End Select
                ' OctagonHead ignores seg2's orientation and is forced to a miter with the head
                ' sum in both slots.
                Case CSOrientation.OctagonHead
                    [CType] = ConstructionType.Miter
                    Details(0) = CSettings.HeadO + CSettings.HeadT
                    Details(1) = CSettings.HeadO + CSettings.HeadT
            End Select
        End If
        ' Cut angles are written by segment-type pair. Two lines use the joint angle directly, two
        ' arcs set one end of seg1 to 0, and any other pair measures a connection through
        ' GetConnectionLoc. The line pair and the mixed pair read [CType], including its default
        ' when no branch above assigned it.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            If [CType] = ConstructionType.Miter Then
                ' Seg1's start is tested against seg2's end with the same 1/32 box, written in
                ' Single. This decides which end of each piece takes the cut, and both pieces get
                ' the same value. Miter splits the joint angle: PI/2 - angle/2. Example: angle
                ' PI/2 gives PI/4, and angle 2*PI/3 gives PI/6.
                If oCompSeg1.LineSeg.StartX + 1.0F / 32 > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 1.0F / 32 < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 1.0F / 32 > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 1.0F / 32 < oCompSeg2.LineSeg.EndY Then
                    ' Seg1 Starts at the End of Segment 2
                    oCompSeg1.StartCutAngle = PI / 2 - angle / 2
                    oCompSeg2.EndCutAngle = PI / 2 - angle / 2
                Else
                    ' Seg1 Starts at the beginning of Segment 2
                    oCompSeg2.StartCutAngle = PI / 2 - angle / 2
                    oCompSeg1.EndCutAngle = PI / 2 - angle / 2
                End If
            Else
                ' Other constructions cut by the angle's distance from square, Abs(angle - PI/2).
                ' Example: PI/2 gives 0, 2*PI/3 gives PI/6, and PI/3 also gives PI/6.
                If oCompSeg1.LineSeg.StartX + 1.0F / 32 > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 1.0F / 32 < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 1.0F / 32 > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 1.0F / 32 < oCompSeg2.LineSeg.EndY Then
                    ' Seg1 Starts at the End of Segment 2
                    oCompSeg1.StartCutAngle = Abs(angle - PI / 2)
                    oCompSeg2.EndCutAngle = Abs(angle - PI / 2)
                Else
                    ' Seg1 Starts at the beginning of Segment 2
                    oCompSeg2.StartCutAngle = Abs(angle - PI / 2)
                    oCompSeg1.EndCutAngle = Abs(angle - PI / 2)
                End If
            End If
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.RadialSegment And oCompSeg2.Seg.SegmentType = SegmentTypes.RadialSegment Then
            ' For two arcs only seg1 changes, and the cut is zero. A StartCutAngle of 0 or more
            ' sends the zero to EndCutAngle, and a negative one is replaced by 0.
            If oCompSeg1.StartCutAngle >= 0 Then
                'Cut at the end of the segment.
                oCompSeg1.EndCutAngle = 0
            Else
                'Cut at the beginning of the segment.
                oCompSeg1.StartCutAngle = 0
            End If
        Else
            ' SegMultiple signs every first offset passed to GetConnectionLoc: 1 normally, -1 when
            ' the line is handled reversed.
            Dim SegMultiple As Integer = 1
            Dim CompLine As LineSegment
            Dim CompRect As CompSegment
            ' Both points start from New Point. If the orientation and [CType] match no Case that
            ' assigns them, they keep those values into the length calculation.
            Dim LinePoint1, LinePoint2 As New Point
            Dim CompRad As RadiusSegment
            Dim CompCircle As CompSegment

            ' The line becomes CompRect and the other segment CompCircle. The line is reversed
            ' when it is seg1 and oCompSeg1First is False, or when it is seg2 and oCompSeg1First
            ' is True. Whether this reversal reaches the caller's segment depends on whether
            ' CompSegment is a class, which CompRect would share, or a structure, which it would
            ' copy.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                CompRect = oCompSeg1
                CompCircle = oCompSeg2
                If oCompSeg1First = False Then
                    ' The new LineSegment takes the end coordinates first and the start second.
                    ' LineSeg is then set from Seg so that both members describe the reversed
                    ' line.
                    CompRect.Seg = New LineSegment(CompRect.LineSeg.EndX, CompRect.LineSeg.EndY, CompRect.LineSeg.StartX, CompRect.LineSeg.StartY)
                    CompRect.LineSeg = CompRect.Seg
                    SegMultiple = -1
                End If
            Else
                CompCircle = oCompSeg1
                CompRect = oCompSeg2
                If oCompSeg1First = True Then
                    CompRect.Seg = New LineSegment(CompRect.LineSeg.EndX, CompRect.LineSeg.EndY, CompRect.LineSeg.StartX, CompRect.LineSeg.StartY)
                    CompRect.LineSeg = CompRect.Seg
                    SegMultiple = -1
                End If
            End If

            CompLine = CompRect.LineSeg
            CompRad = CompCircle.RadSeg

            ' Each orientation supplies two argument pairs, a signed offset along the line's
            ' settings and a head offset, usually one pair of O values and one of O plus T sums.
            ' The distance between the two resulting points sets the cut angle below.
            Select Case CompRect.Orientation
                Case CSOrientation.Sill
                    Select Case [CType]
                        Case ConstructionType.LapHeadThrough
                            ' Sill with LapHeadThrough holds HeadO fixed and steps the sill offset
                            ' from SillO to SillO + SillT. LapSideThrough assigns neither point.
                            LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * CSettings.SillO, CSettings.HeadO)
                            LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)

                        Case ConstructionType.LapSideThrough
                        Case ConstructionType.LapSillThrough
                            ' LapSillThrough steps the sill offset in the same way while holding
                            ' the head offset at HeadO + HeadT.
                            LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * CSettings.SillO, (CSettings.HeadO + CSettings.HeadT))
                            LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SillO + CSettings.SillT), (CSettings.HeadO + CSettings.HeadT))
                        Case ConstructionType.Miter
                            ' Miter varies both offsets, with the sums on point 1 and the O values
                            ' on point 2. Only the distance is used below, so the order does not
                            ' change the result.
                            LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SillO + CSettings.SillT), (CSettings.HeadO + CSettings.HeadT))
                            LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * CSettings.SillO, CSettings.HeadO)
                    End Select
                ' A Head-oriented line matches neither side test and falls to the Else branches,
                ' which use SideO and SideT, except the angle PI miter, which uses HeadT.
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide
                    ' LapHeadThrough holds HeadO and steps the side offset from O to O plus T, and
                    ' LapSideThrough does the same at HeadO + HeadT.
                    Select Case [CType]
                        Case ConstructionType.LapHeadThrough
                            If CompRect.Orientation = CSOrientation.LeftSide Then
                                LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.LeftSideO), CSettings.HeadO)
                                LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf CompRect.Orientation = CSOrientation.RightSide Then
                                LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.RightSideO), CSettings.HeadO)
                                LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                ' A Head-oriented line reaches this Else and takes SideO and
                                ' SideT.
                                LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SideO), CSettings.HeadO)
                                LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If

                        Case ConstructionType.LapSideThrough
                            If CompRect.Orientation = CSOrientation.LeftSide Then
                                LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.LeftSideO), (CSettings.HeadO + CSettings.HeadT))
                                LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.LeftSideO + CSettings.LeftSideT), (CSettings.HeadO + CSettings.HeadT))
                            ElseIf CompRect.Orientation = CSOrientation.RightSide Then
                                LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.RightSideO), (CSettings.HeadO + CSettings.HeadT))
                                LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.RightSideO + CSettings.RightSideT), (CSettings.HeadO + CSettings.HeadT))
                            Else
                                LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SideO), (CSettings.HeadO + CSettings.HeadT))
                                LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SideO + CSettings.SideT), (CSettings.HeadO + CSettings.HeadT))
                            End If
                        Case ConstructionType.LapSillThrough
                        Case ConstructionType.Miter
                            ' An angle of exactly PI skips GetConnectionLoc and places the points
                            ' T apart on the X axis, so the length equals the orientation's T and
                            ' Acos(T / T) = 0 for a positive T. Example: LeftSideT 1.5 gives
                            ' points (0,0) and (1.5,0), length 1.5 and cut angle 0. A T of 0 gives
                            ' length 0, and the Else branch below also yields 0.
                            If angle = PI Then
                                LinePoint1.X = 0
                                LinePoint1.Y = 0
                                If CompRect.Orientation = CSOrientation.LeftSide Then
                                    ' The X offset uses the same T that the Acos step reads for
                                    ' this orientation, so the ratio is exactly 1.
                                    LinePoint2.X = CSettings.LeftSideT
                                ElseIf CompRect.Orientation = CSOrientation.RightSide Then
                                    LinePoint2.X = CSettings.RightSideT
                                Else
                                    LinePoint2.X = CSettings.HeadT
                                End If

                                LinePoint2.Y = 0
                            Else


                                ' A miter at any other angle pairs the O plus T sums with HeadO +
                                ' HeadT for point 1, and the O values with HeadO for point 2.
                                If CompRect.Orientation = CSOrientation.LeftSide Then
                                    LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.LeftSideO + CSettings.LeftSideT), (CSettings.HeadO + CSettings.HeadT))
                                    LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * CSettings.LeftSideO, CSettings.HeadO)
                                ElseIf CompRect.Orientation = CSOrientation.RightSide Then
                                    LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.RightSideO + CSettings.RightSideT), (CSettings.HeadO + CSettings.HeadT))
                                    LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.RightSideO), CSettings.HeadO)
                                Else
                                    LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SideO + CSettings.SideT), (CSettings.HeadO + CSettings.HeadT))
                                    LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.SideO), CSettings.HeadO)
                                End If
                            End If
                    End Select
                Case CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    ' Step heads use HeadO for both offsets on the first point and the head sum
                    ' for both on the second.
                    LinePoint1 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.HeadO), (CSettings.HeadO))
                    LinePoint2 = GetConnectionLoc(CompRect, CompCircle, SegMultiple * (CSettings.HeadO + CSettings.HeadT), (CSettings.HeadO + CSettings.HeadT))
            End Select


            ' Straight-line distance between the two connection points.
            Dim ConnectionLength As Double = Sqrt((LinePoint1.X - LinePoint2.X) ^ 2 + (LinePoint1.Y - LinePoint2.Y) ^ 2)
            ' Acos of T over the distance gives the angle whose cosine is that ratio. Example:
            ' HeadT 1 and a distance of 2 give Acos(0.5) = PI/3, and a distance equal to T gives
            ' 0. A ratio above 1 makes Math.Acos return NaN, which is then stored. A positive
            ' distance with an orientation outside these Cases keeps the joint angle from the
            ' start of the method.
            If ConnectionLength > 0 Then
                Select Case CompRect.Orientation
                    ' Head and both step heads share HeadT as the numerator.
                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                        angle = Acos(CSettings.HeadT / ConnectionLength)
                    Case CSOrientation.LeftSide
                        angle = Acos(CSettings.LeftSideT / ConnectionLength)
                    Case CSOrientation.RightSide
                        angle = Acos(CSettings.RightSideT / ConnectionLength)
                    Case CSOrientation.Sill
                        angle = Acos(CSettings.SillT / ConnectionLength)
                End Select

            Else
                ' Coinciding or unassigned points give a zero length, and the cut angle is then
                ' set to 0 without dividing.
                angle = 0
            End If


            ' In this branch the result goes to oCompSeg1 even when the line is seg2. A
            ' StartCutAngle of 0 or more routes it to EndCutAngle, and a negative one is
            ' overwritten.
            If oCompSeg1.StartCutAngle >= 0 Then
                'Cut at the end of the segment.
                oCompSeg1.EndCutAngle = angle
            Else
                oCompSeg1.StartCutAngle = angle
            End If

        End If
        ' Details is returned on every path, including those that filled neither slot.
        Return Details
    End Function

End Class
