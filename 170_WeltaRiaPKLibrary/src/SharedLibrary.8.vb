' Computes the two end offsets for a joint between two frame members and writes cut angles back
' into the ByRef segments. GetSettings first picks a joinery angle from oCompSeg1 by testing
' whether a point on oCompSeg1 lies within 1/32 of a point on oCompSeg2. It then walks a table
' keyed on both orientations. In that table the geometry chooses a construction-type field of
' CompSettings, and that type chooses offsets alone or offsets plus thicknesses. Last, it derives
' cut angles from the ConType and joinery angle left by those stages, so their order matters. A
' line meeting an arc calls GetConnectionLoc twice and applies Acos to the distance between the
' two points.
Imports System
Imports System.Math
Imports ZALDETIA.Debug.DebugTools
Imports ZALDETIA.LanguageTools
Imports ZALDETIA.LanguageTools.DataTypeTools
Imports ZALDETIA.FileTools
Imports ZALDETIA.MiscTools.ExceptionTools
Imports ZALDETIA.MiscTools

Partial Public Class SharedLibrary : Inherits VSAPKLibrary

#Region "  CalcComLengthHelpers  "
    Partial Public Class CalcComLengthHelpers : Inherits VSACommon

        ''' <summary>
        ''' Returns the offsets for the joint between two frame members: index 0 for oCompSeg1 and
        ''' index 1 for oCompSeg2. Both segments are passed ByRef because the cut angles are written
        ''' into them. oCompSeg1First only matters when one segment is a line and the other an arc,
        ''' where it decides the direction of the line.
        ''' </summary>
        Public Shared Function GetSettings( _
                ByRef oCompSeg1 As CompSegment, _
                ByRef oCompSeg2 As CompSegment, _
                ByVal CSettings As CompSettings, _
                Optional ByVal oCompSeg1First As Boolean = True) As Single()
            ' ConType starts at the enum's zero value and keeps it in any branch that does not
            ' assign it. InnerJoineryAngle starts at 0.
            Dim ConType As ConstructionType
            ' dblCenterX and dblCenterY hold the point tested on oCompSeg2: a line's end, or an
            ' arc's point at StartAngle. They are declared at method scope but are read only by
            ' the match test in the first stage. They play no part in the offsets or the cut
            ' angles.
            Dim InnerJoineryAngle, dblCenterX, dblCenterY As Double
            ' The array has two entries, both 0 until a branch assigns them.
            Dim Settings(1) As Single

            ' Finds the joinery angle used by the tables below. This runs only when at least one
            ' segment is a line; with two arcs InnerJoineryAngle stays 0.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.ptLineSegment Or oCompSeg2.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                ' dblConnX and dblConnY hold the point tested on oCompSeg1. Together with
                ' dblCenterX and dblCenterY they decide whether oCompSeg1's start or end joinery
                ' angle becomes InnerJoineryAngle for the rest of the method.
                Dim dblConnX, dblConnY As Double

                ' This is the point on oCompSeg1 tested for the joint: a line's start, or an arc's
                ' point at StartAngle + EndAngle.
                If oCompSeg1.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                    ' A line in oCompSeg1 contributes its start. For two lines the test therefore
                    ' asks whether oCompSeg1 starts where oCompSeg2 ends, which is the same
                    ' pairing the cut-angle stage checks again at the end.
                    dblConnX = oCompSeg1.LineSeg.StartX
                    dblConnY = oCompSeg1.LineSeg.StartY
                Else
                    ' Angles are in radians, as System.Math Cos and Sin take them. The point is
                    ' the centre plus the radius times (cos, sin). Example: centre (10, 0), radius
                    ' 4 and angle PI/2 give (10, 4).
                    InnerJoineryAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                    ' InnerJoineryAngle serves here only as a scratch angle for computing the
                    ' point. The match test below always overwrites it with one of oCompSeg1's
                    ' joinery angles before this block ends. The sum is used as the arc's far
                    ' angle; for example, StartAngle 0.5 and EndAngle 1.0 give 1.5 rad.
                    dblConnX = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Cos(InnerJoineryAngle)
                    dblConnY = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Sin(InnerJoineryAngle)
                End If

                ' This is the point on oCompSeg2 tested for the joint: a line's end, or an arc's
                ' point at StartAngle.
                If oCompSeg2.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                    ' A line in oCompSeg2 contributes its end point, which pairs with a line start
                    ' in oCompSeg1.
                    dblCenterX = oCompSeg2.LineSeg.EndX
                    dblCenterY = oCompSeg2.LineSeg.EndY
                Else
                    ' This is the same scratch use of InnerJoineryAngle. An arc in oCompSeg2 is
                    ' tested at StartAngle alone, not at the sum used for oCompSeg1, so swapping
                    ' the two arguments changes which points are compared.
                    InnerJoineryAngle = oCompSeg2.RadSeg.StartAngle
                    dblCenterX = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Cos(InnerJoineryAngle)
                    dblCenterY = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Sin(InnerJoineryAngle)
                End If

                ' The two points match when they differ by less than 0.03125 (1/32) on both X and
                ' Y; the bounds are strict. Example: 10.0 against 10.03 matches, but 10.0 against
                ' 10.04 does not. A match takes oCompSeg1's start joinery angle, otherwise its end
                ' joinery angle.
                If dblConnX + 0.03125 > dblCenterX And dblConnX - 0.03125 < dblCenterX And _
                        dblConnY + 0.03125 > dblCenterY And dblConnY - 0.03125 < dblCenterY Then
                    ' Only oCompSeg1's joinery angles are consulted. oCompSeg2's JoineryStartAngle
                    ' and JoineryEndAngle are not read anywhere in this method, so the angle of
                    ' the joint has to be carried by oCompSeg1.
                    InnerJoineryAngle = oCompSeg1.JoineryStartAngle
                Else
                    ' Any miss falls here, including segments that do not touch at all. There is
                    ' no separate outcome for points far apart, so segments that do not meet still
                    ' get oCompSeg1's end joinery angle.
                    InnerJoineryAngle = oCompSeg1.JoineryEndAngle
                End If
            ElseIf oCompSeg1.Seg.SegmentType <> SegmentTypes.ptLineSegment AndAlso oCompSeg2.Seg.SegmentType = SegmentTypes.ptLineSegment Then
            End If

            ' A segment with no orientation gets SillO on both ends, whatever the other segment
            ' is.
            If oCompSeg1.Orientation = Orientation.None Or oCompSeg2.Orientation = Orientation.None Then
                ' The None check runs before the orientation table, so None on either member
                ' overrides every pairing, Other included. ConType is not assigned on this path,
                ' so the cut stage sees its zero value.
                Settings(0) = CSettings.SillO
                Settings(1) = CSettings.SillO
            Else
                ' Offset table. Each end gets either the member's offset (O) or offset plus
                ' thickness (O + T), depending on the construction type picked from CSettings. Top
                ' members use the Head values. Combinations whose Case is empty leave both entries
                ' at 0.
                Select Case oCompSeg1.Orientation
                    ' oCompSeg1 is a sill, so in every arm below the sill value goes in
                    ' Settings(0) and the partner's side or head value goes in Settings(1).
                    Case Orientation.Sill
                        Select Case oCompSeg2.Orientation
                            ' When two sills meet, this empty arm leaves both offsets 0 and does
                            ' not assign ConType, so the cut stage uses ConType's zero value.
                            Case Orientation.Sill
                            Case Orientation.Left, Orientation.Right
                                ' Square-corner test: the angle must lie within 0.03125 rad (about
                                ' 1.79 degrees) of PI/2, with both bounds open. Example: 1.55 and
                                ' 1.60 rad count as square, but 1.61 does not. Wider angles use
                                ' the PolyParaSill type and narrower ones PolyPointSill.
                                If InnerJoineryAngle + 0.03125 > PI / 2 And _
                                        InnerJoineryAngle - 0.03125 < PI / 2 Then
                                    ' The construction type is read from configuration, not
                                    ' derived from the geometry, so the same square corner gives
                                    ' different offsets under different CompSettings. The cut
                                    ' stage reads ConType again, so this assignment also affects
                                    ' the cut angles.
                                    ConType = CSettings.RectSill
                                    ' Settings(0) is assigned before the type switch. Any RectSill
                                    ' value without a matching arm, such as HeadJamb, therefore
                                    ' still returns SillO paired with 0.
                                    Settings(0) = CSettings.SillO
                                    Select Case ConType
                                        ' JambJamb keeps offsets alone on both ends. Example:
                                        ' SillO 0.5 and LeftSideO 0.25 with a Left partner return
                                        ' {0.5, 0.25}.
                                        Case ConstructionType.JambJamb
                                            ' Any partner that is not Left takes the Right values;
                                            ' inside this arm only Left or Right can reach the
                                            ' test.
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO
                                            Else
                                                Settings(1) = CSettings.RightSideO
                                            End If
                                        ' HeadHead and Parapet share one arm here. The sill end
                                        ' keeps SillO and only the side end adds its thickness.
                                        ' Example: RightSideO 0.25 and RightSideT 1.5 give 1.75
                                        ' for a Right partner.
                                        Case ConstructionType.HeadHead, ConstructionType.Parapet
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        ' HeadJamb makes no assignment, so the square corner
                                        ' returns SillO with 0.
                                        Case ConstructionType.HeadJamb
                                    End Select
                                ElseIf InnerJoineryAngle > PI / 2 Then
                                    ' This branch covers corners wider than the square band, that
                                    ' is, above PI/2 + 0.03125. Here Settings(0) is assigned
                                    ' inside each arm, so a type with no arm, such as HeadJamb,
                                    ' leaves both entries 0.
                                    ConType = CSettings.PolyParaSill
                                    Select Case ConType
                                        Case ConstructionType.JambJamb
                                            Settings(0) = CSettings.SillO
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO
                                            Else
                                                Settings(1) = CSettings.RightSideO
                                            End If
                                        ' Parapet keeps the sill at its offset alone but adds the
                                        ' side thickness. It differs from JambJamb only on the
                                        ' side end.
                                        Case ConstructionType.Parapet
                                            Settings(0) = CSettings.SillO
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.HeadHead
                                            ' HeadHead is the only wide-angle type that adds the
                                            ' sill thickness.
                                            Settings(0) = CSettings.SillO + CSettings.SillT
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.HeadJamb
                                    End Select
                                Else
                                    ' Narrower than square: PolyPointSill, which adds the sill
                                    ' thickness for every type listed.
                                    ConType = CSettings.PolyPointSill
                                    ' This branch covers narrow corners, below PI/2 - 0.03125. The
                                    ' Select has no HeadJamb arm at all, so HeadJamb returns {0,
                                    ' 0}.
                                    Select Case ConType
                                        ' JambJamb adds the sill thickness but keeps the side at
                                        ' its offset alone. Parapet and HeadHead below add both
                                        ' thicknesses and give identical pairs.
                                        Case ConstructionType.JambJamb
                                            Settings(0) = CSettings.SillO + CSettings.SillT
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO
                                            Else
                                                Settings(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.Parapet
                                            Settings(0) = CSettings.SillO + CSettings.SillT
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.HeadHead
                                            Settings(0) = CSettings.SillO + CSettings.SillT
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                End If
                            ' When a sill meets Head or Ext, these empty arms leave both offsets 0
                            ' and ConType unassigned.
                            Case Orientation.Head
                            Case Orientation.Ext
                            ' The Top member's head values supply Settings(1). No square-corner
                            ' test applies to this pairing; only the segment types choose which
                            ' type field is read.
                            Case Orientation.Top
                                ' RadEyeSill applies as soon as either segment is not a line.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.ptLineSegment And _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                                    ' Two lines always use PolyPointSill, whatever the angle
                                    ' between them.
                                    ConType = CSettings.PolyPointSill
                                Else
                                    ConType = CSettings.RadEyeSill
                                End If
                                ' JambJamb has no arm in this Select, so it returns {0, 0}.
                                Select Case ConType
                                    ' HeadJamb adds thickness on the sill end only. Parapet and
                                    ' HeadHead below add it on both ends and give the same pair.
                                    ' Example: SillO 0.5, SillT 1, HeadO 0.25 and HeadT 2 give
                                    ' {1.5, 0.25} for HeadJamb and {1.5, 2.25} for the other two.
                                    Case ConstructionType.HeadJamb
                                        Settings(0) = CSettings.SillO + CSettings.SillT
                                        Settings(1) = CSettings.HeadO
                                    Case ConstructionType.Parapet
                                        Settings(0) = CSettings.SillO + CSettings.SillT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.HeadHead
                                        Settings(0) = CSettings.SillO + CSettings.SillT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            ' Any other partner orientation leaves both entries 0.
                            Case Else
                        End Select
                    ' oCompSeg1 is a Left or Right member, so the side value goes in Settings(0).
                    ' Each side arm below picks Left or Right values by oCompSeg1's orientation.
                    Case Orientation.Left, Orientation.Right
                        Select Case oCompSeg2.Orientation
                            Case Orientation.Sill
                                ' Uses the same square-corner test and type selection as the
                                ' Sill-to-side case, with the indexes swapped: the side's value
                                ' goes in Settings(0).
                                If InnerJoineryAngle + 0.03125 > PI / 2 And _
                                        InnerJoineryAngle - 0.03125 < PI / 2 Then
                                    ' Unlike the Sill-to-side square branch, nothing is assigned
                                    ' before the type switch here, so HeadJamb returns {0, 0}.
                                    ConType = CSettings.RectSill
                                    Select Case ConType
                                        ' The table is not symmetric when the arguments are
                                        ' swapped. Sill-to-side JambJamb gives {SillO, SideO},
                                        ' while this side-to-Sill JambJamb gives {SideO, SillO +
                                        ' SillT}.
                                        Case ConstructionType.JambJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO
                                            Else
                                                Settings(0) = CSettings.RightSideO
                                            End If
                                            Settings(1) = CSettings.SillO + CSettings.SillT
                                        ' Parapet is the reverse of JambJamb: side offset plus
                                        ' thickness, with the sill offset alone.
                                        Case ConstructionType.Parapet
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.SillO
                                        ' HeadHead adds thickness on both ends.
                                        Case ConstructionType.HeadHead
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.SillO + CSettings.SillT
                                    End Select
                                ElseIf InnerJoineryAngle > PI / 2 Then
                                    ' This branch covers wider corners. HeadJamb has no arm here,
                                    ' leaving {0, 0}.
                                    ConType = CSettings.PolyParaSill
                                    Select Case ConType
                                        ' On the wide path, JambJamb and HeadHead give the same
                                        ' pairs as in the square table above; only Parapet
                                        ' differs.
                                        Case ConstructionType.JambJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO
                                            Else
                                                Settings(0) = CSettings.RightSideO
                                            End If
                                            Settings(1) = CSettings.SillO + CSettings.SillT
                                        ' Parapet on the wide path uses offsets alone on both
                                        ' ends, unlike the square Parapet, which adds the side
                                        ' thickness.
                                        Case ConstructionType.Parapet
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO
                                            Else
                                                Settings(0) = CSettings.RightSideO
                                            End If
                                            Settings(1) = CSettings.SillO
                                        Case ConstructionType.HeadHead
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.SillO + CSettings.SillT
                                    End Select
                                Else
                                    ' On narrow corners every listed type adds the side thickness,
                                    ' and only Parapet drops the sill thickness. HeadJamb again
                                    ' has no arm.
                                    ConType = CSettings.PolyPointSill
                                    Select Case ConType
                                        Case ConstructionType.JambJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.SillO + CSettings.SillT
                                        Case ConstructionType.Parapet
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.SillO
                                        Case ConstructionType.HeadHead
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.SillO + CSettings.SillT
                                    End Select
                                End If
                            ' Two side members meeting hit this empty arm and return {0, 0}.
                            Case Orientation.Left, Orientation.Right
                            ' Case Is = Orientation.Head tests the same equality as Case
                            ' Orientation.Head. The endpoint comparison below reads LineSeg
                            ' coordinates on both members whatever their segment types.
                            Case Is = Orientation.Head
                                ' This test uses exact equality, unlike the 1/32 tolerance used
                                ' elsewhere. The fixed HeadHead offsets apply only when oCompSeg1
                                ' starts exactly where oCompSeg2 ends.
                                If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                                        oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                    ' ConType is fixed to HeadHead without consulting CSettings.
                                    ' When both members are lines, the cut stage therefore applies
                                    ' the halving formula to this corner.
                                    ConType = ConstructionType.HeadHead
                                    If oCompSeg1.Orientation = Orientation.Left Then
                                        Settings(0) = CSettings.LeftSideO
                                    Else
                                        Settings(0) = CSettings.RightSideO
                                    End If
                                    Settings(1) = CSettings.HeadO
                                Else
                                    ' Ends that are not exactly equal take the configured RectHead
                                    ' type, even when they lie within 1/32 of each other.
                                    ConType = CSettings.RectHead
                                    Select Case ConType
                                        ' HeadJamb gives offsets alone on both ends, the same pair
                                        ' as the fixed HeadHead arm above.
                                        Case ConstructionType.HeadJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO
                                            Else
                                                Settings(0) = CSettings.RightSideO
                                            End If
                                            Settings(1) = CSettings.HeadO
                                        ' JambJamb adds the side thickness but not the head
                                        ' thickness; HeadHead below adds both.
                                        Case ConstructionType.JambJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO
                                        Case ConstructionType.HeadHead
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            Case Orientation.Ext
                                ' For an Ext member the branches are the other way round from
                                ' Head. Meeting ends select the RectHead table; otherwise the
                                ' joint is HeadHead with offsets only.
                                If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                                        oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                    ' Compared with the Head partner, HeadJamb here adds the side
                                    ' thickness. It gives {SideO + SideT, HeadO} instead of
                                    ' {SideO, HeadO}.
                                    ConType = CSettings.RectHead
                                    Select Case ConType
                                        Case ConstructionType.HeadJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO
                                        ' JambJamb and HeadHead give identical pairs here, with
                                        ' both thicknesses added.
                                        Case ConstructionType.JambJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.HeadHead
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                Else
                                    ' This is a fixed HeadHead joint with offsets alone; again
                                    ' CSettings does not choose the type.
                                    ConType = ConstructionType.HeadHead
                                    If oCompSeg1.Orientation = Orientation.Left Then
                                        Settings(0) = CSettings.LeftSideO
                                    Else
                                        Settings(0) = CSettings.RightSideO
                                    End If
                                    Settings(1) = CSettings.HeadO
                                End If
                            ' A side meeting Top has three angle bands, and each reads its own
                            ' type field. Square corners use RectHead, wide ones PolyTrapSSide or
                            ' RadExtEyeSide, and narrow ones PolyTrapTSide or RadQEyeTSide.
                            Case Is = Orientation.Top
                                ' The square path needs both members to be lines. A square corner
                                ' with an arc falls through to the wider or narrower branches
                                ' below.
                                If InnerJoineryAngle + 0.03125 > PI / 2 And _
                                        InnerJoineryAngle - 0.03125 < PI / 2 And _
                                        oCompSeg1.Seg.SegmentType = SegmentTypes.ptLineSegment And _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                                    ' RectHead is the same field the Head and Ext partners use, so
                                    ' one setting governs square side-to-head corners.
                                    ConType = CSettings.RectHead
                                    Select Case ConType
                                        Case ConstructionType.HeadJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO
                                            Else
                                                Settings(0) = CSettings.RightSideO
                                            End If
                                            Settings(1) = CSettings.HeadO
                                        Case ConstructionType.JambJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO
                                            Else
                                                Settings(0) = CSettings.RightSideO
                                            End If
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        ' Parapet has an empty arm in this table and in the other
                                        ' Top-related tables, so it returns {0, 0} here.
                                        Case ConstructionType.Parapet
                                        Case ConstructionType.HeadHead
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                ElseIf InnerJoineryAngle > PI / 2 Then
                                    ' Elliptical arcs select the RadExtEyeSide type, straight
                                    ' members PolyTrapSSide.
                                    If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                            oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                        ' Only ptEllipticalArcSegment counts as an arc for this
                                        ' choice; any other segment type selects PolyTrapSSide.
                                        ConType = CSettings.RadExtEyeSide
                                    Else
                                        ConType = CSettings.PolyTrapSSide
                                    End If
                                    ' The band around PI is open on both sides. Example: 3.13 rad
                                    ' qualifies because 3.13 + 0.03125 exceeds PI and 3.13 -
                                    ' 0.03125 falls below it, while 3.10 does not. Two straight
                                    ' members never take this override.
                                    If (oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                            oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment) And _
                                            InnerJoineryAngle + 0.03125 > PI And _
                                            InnerJoineryAngle - 0.03125 < PI Then
                                        ' The override replaces the type chosen just above. It
                                        ' gives head offset plus thickness even to oCompSeg1,
                                        ' which is a side member here.
                                        ConType = ConstructionType.HeadHead
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        ' The type table for wide corners matches the square
                                        ' RectHead table above arm for arm, so only the type field
                                        ' that is read differs.
                                        Select Case ConType
                                            Case ConstructionType.HeadJamb
                                                If oCompSeg1.Orientation = Orientation.Left Then
                                                    Settings(0) = CSettings.LeftSideO
                                                Else
                                                    Settings(0) = CSettings.RightSideO
                                                End If
                                                Settings(1) = CSettings.HeadO
                                            Case ConstructionType.JambJamb
                                                If oCompSeg1.Orientation = Orientation.Left Then
                                                    Settings(0) = CSettings.LeftSideO
                                                Else
                                                    Settings(0) = CSettings.RightSideO
                                                End If
                                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                                            Case ConstructionType.Parapet
                                            Case ConstructionType.HeadHead
                                                If oCompSeg1.Orientation = Orientation.Left Then
                                                    Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Else
                                                    Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        End Select
                                    End If
                                Else
                                    ' Narrow angle: RadQEyeTSide for elliptical arcs,
                                    ' PolyTrapTSide otherwise.
                                    If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                            oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                        ' No override at PI applies on this path, because the
                                        ' angle here is at most PI/2.
                                        ConType = CSettings.RadQEyeTSide
                                    Else
                                        ConType = CSettings.PolyTrapTSide
                                    End If
                                    Select Case ConType
                                        ' In the narrow table every listed type adds the side
                                        ' thickness, whereas HeadJamb and JambJamb in the square
                                        ' and wide tables keep the side offset alone.
                                        Case ConstructionType.HeadJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO
                                        Case ConstructionType.JambJamb
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.Parapet
                                        Case ConstructionType.HeadHead
                                            If oCompSeg1.Orientation = Orientation.Left Then
                                                Settings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            ' Other partners leave both entries 0.
                            Case Else
                        End Select
                    ' oCompSeg1 is a Top member, so its head values go in Settings(0) and the
                    ' partner's values in Settings(1).
                    Case Orientation.Top
                        Select Case oCompSeg2.Orientation
                            Case Orientation.Sill
                                ' An elliptical arc on either side always uses RadEyeSill. Only
                                ' the other members are split into square (RectSill) and pointed
                                ' (PolyPointSill) by the 0.03125 rad band.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                    ' The Sill-to-Top direction reads the same RadEyeSill field,
                                    ' but it selects that field for any non-line segment rather
                                    ' than only for elliptical arcs.
                                    ConType = CSettings.RadEyeSill
                                Else
                                    If InnerJoineryAngle + 0.03125 > PI / 2 And _
                                            InnerJoineryAngle - 0.03125 < PI / 2 Then
                                        ConType = CSettings.RectSill
                                    Else
                                        ConType = CSettings.PolyPointSill
                                    End If
                                End If

                                ' Every listed type adds the head thickness on the Top end.
                                ' HeadJamb, JambJamb and HeadHead give the same pair, and only
                                ' Parapet leaves the sill at its offset alone. Example: HeadO
                                ' 0.25, HeadT 2, SillO 0.5 and SillT 1 give {2.25, 1.5}, or {2.25,
                                ' 0.5} for Parapet.
                                Select Case ConType
                                    Case ConstructionType.HeadJamb
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.JambJamb
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.Parapet
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SillO
                                    Case ConstructionType.HeadHead
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            Case Orientation.Left, Orientation.Right
                                ' Top to side: the square path again needs two lines, as in the
                                ' side-to-Top case, with the indexes swapped so the head value
                                ' goes in Settings(0).
                                If InnerJoineryAngle + 0.03125 > PI / 2 And _
                                        InnerJoineryAngle - 0.03125 < PI / 2 And _
                                        oCompSeg1.Seg.SegmentType = SegmentTypes.ptLineSegment And _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                                    ' HeadJamb gives the head offset alone with the side offset
                                    ' plus thickness.
                                    ConType = CSettings.RectHead
                                    Select Case ConType
                                        Case ConstructionType.HeadJamb
                                            Settings(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.JambJamb
                                            Settings(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO
                                            Else
                                                Settings(1) = CSettings.RightSideO
                                            End If
                                        ' Parapet makes no assignment, so it returns {0, 0}.
                                        Case ConstructionType.Parapet
                                        Case ConstructionType.HeadHead
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = Orientation.Left Then
                                                Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                Else
                                    ' A square corner that involves an arc also reaches this
                                    ' branch. It lands on the wide side when its angle is even
                                    ' slightly above PI/2, and on the narrow side otherwise.
                                    If InnerJoineryAngle > PI / 2 Then
                                        If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                                oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                            ConType = CSettings.RadExtEyeSide
                                        Else
                                            ConType = CSettings.PolyTrapSSide
                                        End If
                                        ' Repeats the arc test to choose between the arc and
                                        ' straight offset tables for the type just selected.
                                        If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                                oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                            ' In the arc table the head end takes HeadO + HeadT
                                            ' for every type that assigns, and JambJamb keeps the
                                            ' side at its offset alone.
                                            Select Case ConType
                                                Case ConstructionType.HeadJamb
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    If oCompSeg2.Orientation = Orientation.Left Then
                                                        Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                    Else
                                                        Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                                    End If
                                                Case ConstructionType.JambJamb
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    If oCompSeg2.Orientation = Orientation.Left Then
                                                        Settings(1) = CSettings.LeftSideO
                                                    Else
                                                        Settings(1) = CSettings.RightSideO
                                                    End If
                                                Case ConstructionType.Parapet
                                                Case ConstructionType.HeadHead
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    If oCompSeg2.Orientation = Orientation.Left Then
                                                        Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                    Else
                                                        Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                                    End If
                                            End Select
                                            ' An arc joint at exactly PI, a straight continuation,
                                            ' overrides the table with head offset plus thickness
                                            ' on both ends.
                                            If InnerJoineryAngle = PI Then
                                                ' The test above is exact, unlike the 1/32 rad band
                                                ' in the side-to-Top case. An angle of 3.14
                                                ' therefore keeps the table's pair.
                                                ConType = ConstructionType.HeadHead
                                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                                            End If
                                        Else
                                            ' The straight table matches the square RectHead table
                                            ' above arm for arm. Wide straight corners therefore
                                            ' differ from square ones only in which type field is
                                            ' read.
                                            Select Case ConType
                                                Case ConstructionType.HeadJamb
                                                    Settings(0) = CSettings.HeadO
                                                    If oCompSeg2.Orientation = Orientation.Left Then
                                                        Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                    Else
                                                        Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                                    End If
                                                Case ConstructionType.JambJamb
                                                    Settings(0) = CSettings.HeadO
                                                    If oCompSeg2.Orientation = Orientation.Left Then
                                                        Settings(1) = CSettings.LeftSideO
                                                    Else
                                                        Settings(1) = CSettings.RightSideO
                                                    End If
                                                Case ConstructionType.Parapet
                                                Case ConstructionType.HeadHead
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    If oCompSeg2.Orientation = Orientation.Left Then
                                                        Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                    Else
                                                        Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                                    End If
                                            End Select
                                        End If
                                    Else
                                        ' Narrow angle: the same arc or straight type split as
                                        ' above. The head end takes HeadO + HeadT for every type
                                        ' that assigns here.
                                        If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                                oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                            ConType = CSettings.RadQEyeTSide
                                        Else
                                            ConType = CSettings.PolyTrapTSide
                                        End If
                                        ' This narrow table matches the wide-angle arc table above
                                        ' arm for arm.
                                        Select Case ConType
                                            Case ConstructionType.HeadJamb
                                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                If oCompSeg2.Orientation = Orientation.Left Then
                                                    Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Else
                                                    Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                            Case ConstructionType.JambJamb
                                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                If oCompSeg2.Orientation = Orientation.Left Then
                                                    Settings(1) = CSettings.LeftSideO
                                                Else
                                                    Settings(1) = CSettings.RightSideO
                                                End If
                                            Case ConstructionType.Parapet
                                            Case ConstructionType.HeadHead
                                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                If oCompSeg2.Orientation = Orientation.Left Then
                                                    Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                                Else
                                                    Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                                End If
                                        End Select
                                    End If
                                End If
                            ' For a Head partner, ConType is fixed to HeadHead without consulting
                            ' CSettings.
                            Case Orientation.Head
                                ConType = ConstructionType.HeadHead
                                ' Top meeting Head or Ext is always head-to-head. Thickness is
                                ' added on both ends only when an elliptical arc is involved.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.HeadO
                                End If
                            ' An Ext partner follows the same rule as Head.
                            Case Orientation.Ext
                                ConType = ConstructionType.HeadHead
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.HeadO
                                End If
                            ' Top meeting Top splits four ways: two elliptical arcs, exactly one
                            ' elliptical arc, a horizontal line, or two sloped lines.
                            Case Is = Orientation.Top
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment And _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                    ' The arcs continue one another when one arc's StartAngle
                                    ' equals the other's StartAngle + EndAngle, compared exactly.
                                    ' Both ends then get head offset plus thickness.
                                    If oCompSeg1.RadSeg.StartAngle = (oCompSeg2.RadSeg.StartAngle + _
                                            oCompSeg2.RadSeg.EndAngle) Or
                                            (oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle) = _
                                            oCompSeg2.RadSeg.StartAngle Then
                                        ' ConType is not assigned on this path, so the cut stage
                                        ' sees its zero value. Example: oCompSeg1 with StartAngle
                                        ' 1.25 matches oCompSeg2 with StartAngle 0.5 and EndAngle
                                        ' 0.75.
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        ' Arcs that do not continue one another take the
                                        ' RadGothicHead type.
                                        ConType = CSettings.RadGothicHead
                                        ' RadGothicHead is read only on the path where the two
                                        ' arcs do not continue one another.
                                        Select Case ConType
                                            Case ConstructionType.HeadJamb
                                                ' Compares the arc centres. With oCompSeg1's centre
                                                ' to the right of oCompSeg2's, both ends add
                                                ' thickness; otherwise only oCompSeg1's end does.
                                                If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                    ' Example: centres at X 6 for oCompSeg1 and X 2 for
                                                    ' oCompSeg2 take this arm. Centres at X 2 and X 6,
                                                    ' or at equal X, take the second arm, where
                                                    ' oCompSeg2 keeps HeadO alone.
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                                Else
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    Settings(1) = CSettings.HeadO
                                                End If
                                            ' JambJamb and Parapet make no assignment, so they
                                            ' return {0, 0}.
                                            Case ConstructionType.JambJamb
                                            Case ConstructionType.HeadHead
                                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                                            Case ConstructionType.Parapet
                                        End Select
                                    End If
                                ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Or _
                                        oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                                    ' Exactly one member is an elliptical arc here, because two
                                    ' arcs were handled above. Both ends take head offset plus
                                    ' thickness, and ConType is left unassigned.
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                ElseIf oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or _
                                        oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                    ' Neither member is an elliptical arc here. A line counts as
                                    ' horizontal only when its StartY equals its EndY exactly, for
                                    ' example (0, 5) to (10, 5). The PolyClipHead type does not
                                    ' change these offsets and is read only by the cut stage.
                                    ConType = CSettings.PolyClipHead
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Both lines are sloped, so the PolyPointHead type applies.
                                    ConType = CSettings.PolyPointHead
                                    ' Both lines are sloped here. HeadJamb compares the start X
                                    ' values, HeadHead gives both thicknesses, and JambJamb and
                                    ' Parapet return {0, 0}.
                                    Select Case ConType
                                        Case ConstructionType.HeadJamb
                                            ' Which line starts further left decides whether
                                            ' oCompSeg1's end or start joinery angle is checked.
                                            ' An angle of PI/2 or more keeps oCompSeg1 at HeadO
                                            ' alone.
                                            If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                                ' Example: oCompSeg1 starting at X 0 and oCompSeg2
                                                ' at X 4, with a JoineryEndAngle of 1.2 rad (below
                                                ' PI/2, about 1.571), take the Else arm. Both ends
                                                ' then get head offset plus thickness.
                                                If oCompSeg1.JoineryEndAngle >= PI / 2 Then
                                                    Settings(0) = CSettings.HeadO
                                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                                Else
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                                End If
                                            Else
                                                ' Equal start X values also come here. Example: a
                                                ' JoineryStartAngle of 1.6 rad reaches PI/2, so both
                                                ' ends keep HeadO alone.
                                                If oCompSeg1.JoineryStartAngle >= PI / 2 Then
                                                    Settings(0) = CSettings.HeadO
                                                    Settings(1) = CSettings.HeadO
                                                Else
                                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                    Settings(1) = CSettings.HeadO
                                                End If
                                            End If
                                        Case ConstructionType.JambJamb
                                        Case ConstructionType.HeadHead
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.Parapet
                                    End Select
                                End If
                            Case Else
                        End Select
                    ' oCompSeg1 is a Head member. Among the sides only Left is handled. Right
                    ' falls to Case Else, and Sill, Head and Ext have empty arms; all of these
                    ' return {0, 0}.
                    Case Is = Orientation.Head
                        Select Case oCompSeg2.Orientation
                            Case Orientation.Sill
                            Case Orientation.Left
                                ' Exact endpoint equality selects the RectHead table; otherwise
                                ' the joint is head-to-head with offsets only.
                                If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                                        oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                    ' Exactly meeting ends pick the configured table here, as when
                                    ' a side meets Ext. This is the reverse of a side meeting
                                    ' Head.
                                    ConType = CSettings.RectHead
                                    Select Case ConType
                                        ' HeadJamb adds thickness on the side end only, JambJamb
                                        ' adds it on the head end only, and HeadHead adds both.
                                        Case ConstructionType.HeadJamb
                                            Settings(0) = CSettings.HeadO
                                            Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Case ConstructionType.JambJamb
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.LeftSideO
                                        Case ConstructionType.HeadHead
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    End Select
                                Else
                                    ' When the ends are apart, even by less than 1/32, the joint
                                    ' is a fixed HeadHead with offsets alone.
                                    ConType = ConstructionType.HeadHead
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.LeftSideO
                                End If
                            Case Is = Orientation.Head
                            Case Is = Orientation.Ext
                            ' Head meeting Top is a fixed HeadHead joint with HeadO on both ends
                            ' and no segment-type check. Top meeting Head, by contrast, adds
                            ' thickness when an elliptical arc is involved.
                            Case Is = Orientation.Top
                                ConType = ConstructionType.HeadHead
                                Settings(0) = CSettings.HeadO
                                Settings(1) = CSettings.HeadO
                            Case Else
                        End Select
                    ' oCompSeg1 is an Ext member. Among the sides only Right is handled; Left has
                    ' an empty arm.
                    Case Is = Orientation.Ext
                        Select Case oCompSeg2.Orientation
                            Case Orientation.Sill
                            Case Orientation.Left
                            Case Orientation.Right
                                ' Exact endpoint equality here gives head-to-head with offsets
                                ' only; otherwise the RectHead table applies.
                                If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And _
                                        oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                    ' The branches are the reverse of Head meeting Left. Exactly
                                    ' meeting ends give fixed offsets, and a miss reads the
                                    ' RectHead field.
                                    ConType = ConstructionType.HeadHead
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.RightSideO
                                Else
                                    ConType = CSettings.RectHead
                                    Select Case ConType
                                        Case ConstructionType.HeadJamb
                                            Settings(0) = CSettings.HeadO
                                            Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        ' JambJamb gives offsets alone on both ends here. For Head
                                        ' meeting Left, JambJamb instead adds the head thickness.
                                        Case ConstructionType.JambJamb
                                            Settings(0) = CSettings.HeadO
                                            Settings(1) = CSettings.RightSideO
                                        Case ConstructionType.HeadHead
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End Select
                                End If
                            Case Orientation.Head
                            Case Orientation.Top
                                ' Ext meeting Top mirrors Head meeting Top: a fixed HeadHead joint
                                ' with HeadO on both ends.
                                ConType = ConstructionType.HeadHead
                                Settings(0) = CSettings.HeadO
                                Settings(1) = CSettings.HeadO
                            Case Else
                        End Select
                    ' An Other member joins head-to-head with offset plus thickness on both ends,
                    ' whatever oCompSeg2 is.
                    Case Orientation.Other
                        ConType = ConstructionType.HeadHead
                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                    ' Any other oCompSeg1 orientation leaves both entries 0 and ConType
                    ' unassigned.
                    Case Else
                End Select
            End If

            ' Cut angles for two lines come from the joinery angle chosen in the first step and
            ' from ConType as set by the table above. A ConType that no branch assigned keeps its
            ' zero value.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.ptLineSegment And _
                    oCompSeg2.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                ' Only HeadHead takes the halving formula; every other ConType value takes the
                ' absolute-deviation formula in the Else arm.
                If ConType = ConstructionType.HeadHead Then
                    ' If oCompSeg1 starts within 1/32 of where oCompSeg2 ends, the cut goes on
                    ' oCompSeg1's start and oCompSeg2's end. Otherwise it goes on oCompSeg2's
                    ' start and oCompSeg1's end. Each call sets one end of each segment.
                    If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And _
                            oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                        ' Head-to-head joints split the joinery angle evenly between the two
                        ' pieces. Example: a joinery angle of PI/2 gives PI/4 (45 degrees) on each
                        ' piece; 2PI/3 (120 degrees) gives PI/6 (30 degrees).
                        oCompSeg1.StartCutAngle = PI / 2 - InnerJoineryAngle / 2
                        ' Both pieces get the same value, so the two cut angles sum to PI -
                        ' InnerJoineryAngle. Example: a straight run of PI gives 0 on both.
                        oCompSeg2.EndCutAngle = PI / 2 - InnerJoineryAngle / 2
                    Else
                        oCompSeg2.StartCutAngle = PI / 2 - InnerJoineryAngle / 2
                        oCompSeg1.EndCutAngle = PI / 2 - InnerJoineryAngle / 2
                    End If
                Else
                    ' 0.03125F is a Single literal, but 1/32 is exact in binary, so this tolerance
                    ' equals the Double one used in the first stage. For two lines, both tests
                    ' compare oCompSeg1's start with oCompSeg2's end.
                    If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And _
                            oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And _
                            oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                        ' Other joint types cut by how far the joinery angle departs from square.
                        ' Example: PI/2 gives 0, a straight cut. 2PI/3 gives PI/6, and PI/3 also
                        ' gives PI/6 because the difference is taken as an absolute value.
                        oCompSeg1.StartCutAngle = Abs(InnerJoineryAngle - PI / 2)
                        ' Each piece gets the full deviation, not half of it as in the HeadHead
                        ' formula.
                        oCompSeg2.EndCutAngle = Abs(InnerJoineryAngle - PI / 2)
                    Else
                        oCompSeg2.StartCutAngle = Abs(InnerJoineryAngle - PI / 2)
                        oCompSeg1.EndCutAngle = Abs(InnerJoineryAngle - PI / 2)
                    End If
                End If
            ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment And _
                    oCompSeg2.Seg.SegmentType = SegmentTypes.ptEllipticalArcSegment Then
                ' With two arcs no angle is computed. One end of oCompSeg1 is set to a square cut
                ' of 0, and the sign of StartCutAngle picks which end. oCompSeg2 is left as it is.
                If oCompSeg1.StartCutAngle >= 0 Then
                    ' A StartCutAngle of exactly 0 counts as non-negative and sends the zero to
                    ' EndCutAngle. Example: a StartCutAngle of -1 becomes 0, and EndCutAngle keeps
                    ' its value.
                    oCompSeg1.EndCutAngle = 0
                Else
                    oCompSeg1.StartCutAngle = 0
                End If
            Else
                ' One line and one arc: the cut angle comes from the distance between two points
                ' returned by GetConnectionLoc, not from the joinery angle directly.
                Dim sngJambLength As Double
                ' iDirection signs only the first offset passed to GetConnectionLoc; the second
                ' offset is never negated.
                Dim iDirection As Integer = 1
                Dim oLineSeg As LineSegment
                Dim oLineCompSeg As CompSegment
                Dim oArcSeg As RadiusSegment
                Dim oArcCompSeg As CompSegment
                Dim pntLineConn As New Point
                Dim pntArcConn As New Point

                ' The line is reversed, and iDirection set to -1, exactly when it is not the
                ' segment that oCompSeg1First names as first. That is a line in oCompSeg1 with
                ' oCompSeg1First False, or a line in oCompSeg2 with oCompSeg1First True.
                ' iDirection then flips the sign of every first offset passed to GetConnectionLoc.
                If oCompSeg1.Seg.SegmentType = SegmentTypes.ptLineSegment Then
                    ' The line and the arc are sorted into fixed roles, so the code below can read
                    ' LineSeg and RadSeg without testing segment types again.
                    oLineCompSeg = oCompSeg1
                    oArcCompSeg = oCompSeg2

                    If Not oCompSeg1First Then
                        ' The reversed line swaps the start and end coordinates. Example: (0, 0)
                        ' to (10, 0) becomes (10, 0) to (0, 0).
                        oLineCompSeg.Seg = New LineSegment(oLineCompSeg.LineSeg.EndX, oLineCompSeg.LineSeg.EndY, _
                                oLineCompSeg.LineSeg.StartX, oLineCompSeg.LineSeg.StartY)
                        ' LineSeg is set as well as Seg because the code below reads the line only
                        ' through LineSeg.
                        oLineCompSeg.LineSeg = oLineCompSeg.Seg
                        iDirection = -1
                    End If
                Else
                    oArcCompSeg = oCompSeg1
                    oLineCompSeg = oCompSeg2

                    ' With the line in oCompSeg2 the test is inverted: the line is reversed when
                    ' oCompSeg1First is True.
                    If oCompSeg1First Then
                        oLineCompSeg.Seg = New LineSegment(oLineCompSeg.LineSeg.EndX, oLineCompSeg.LineSeg.EndY, _
                                oLineCompSeg.LineSeg.StartX, oLineCompSeg.LineSeg.StartY)
                        oLineCompSeg.LineSeg = oLineCompSeg.Seg
                        iDirection = -1
                    End If
                End If
                oLineSeg = oLineCompSeg.LineSeg
                oArcSeg = oArcCompSeg.RadSeg

                ' The switch reads the line's orientation only; the arc's orientation does not
                ' affect the points.
                Select Case oLineCompSeg.Orientation
                    Case Orientation.Left, Orientation.Top, Orientation.Right
                        ' A Top line uses the general SideO and SideT values; Left and Right lines
                        ' use their own.
                        Select Case ConType
                            Case ConstructionType.HeadJamb
                                If oLineCompSeg.Orientation = Orientation.Left Then
                                    ' HeadJamb: the two points differ only in the first value, by
                                    ' the side thickness.
                                    pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * CSettings.LeftSideO, CSettings.HeadO)
                                    ' Example: LeftSideO 0.25 and LeftSideT 1.5 give first values
                                    ' of 0.25 and 1.75, negated when iDirection is -1. Both calls
                                    ' pass HeadO as the second value.
                                    pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                                ElseIf oLineCompSeg.Orientation = Orientation.Right Then
                                    pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * CSettings.RightSideO, CSettings.HeadO)
                                    pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                                Else
                                    ' Given the outer Case, this Else arm serves only a Top line.
                                    pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * CSettings.SideO, CSettings.HeadO)
                                    pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                                End If
                            ' JambJamb follows HeadJamb but passes HeadO + HeadT as the second
                            ' value.
                            Case ConstructionType.JambJamb
                                If oLineCompSeg.Orientation = Orientation.Left Then
                                    pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                    pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                                ElseIf oLineCompSeg.Orientation = Orientation.Right Then
                                    pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                    pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                                Else
                                    pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                    pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                            iDirection * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                End If
                            Case ConstructionType.HeadHead
                                ' An angle of exactly PI means the line and the arc continue
                                ' straight on. The two points then lie one thickness apart on the
                                ' X axis. For a Left, Right or Top line that distance equals the
                                ' thickness used below, so the cut angle is Acos(1) = 0, a square
                                ' cut. Example: LeftSideT 1.5 gives points (0, 0) and (1.5, 0),
                                ' which are 1.5 apart.
                                If InnerJoineryAngle = PI Then
                                    pntLineConn.X = 0
                                    pntLineConn.Y = 0
                                    If oLineCompSeg.Orientation = Orientation.Left Then
                                        pntArcConn.X = CSettings.LeftSideT
                                    ElseIf oLineCompSeg.Orientation = Orientation.Right Then
                                        pntArcConn.X = CSettings.RightSideT
                                    Else
                                        pntArcConn.X = CSettings.SideT
                                    End If
                                    pntArcConn.Y = 0
                                Else
                                    If oLineCompSeg.Orientation = Orientation.Left Then
                                        ' Head-to-head: the line point takes the side and head
                                        ' offsets plus thicknesses, the arc point the offsets
                                        ' alone.
                                        pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                                iDirection * (CSettings.LeftSideO + CSettings.LeftSideT), _
                                                CSettings.HeadO + CSettings.HeadT)
                                        pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                                iDirection * CSettings.LeftSideO, CSettings.HeadO)
                                    ElseIf oLineCompSeg.Orientation = Orientation.Right Then
                                        pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                                iDirection * (CSettings.RightSideO + CSettings.RightSideT), _
                                                CSettings.HeadO + CSettings.HeadT)
                                        pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                                iDirection * CSettings.RightSideO, CSettings.HeadO)
                                    Else
                                        pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                                iDirection * (CSettings.SideO + CSettings.SideT), _
                                                CSettings.HeadO + CSettings.HeadT)
                                        pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                                iDirection * CSettings.SideO, CSettings.HeadO)
                                    End If
                                End If

                            Case ConstructionType.Parapet
                        End Select
                    Case Orientation.Head, Orientation.Ext
                        ' Head and Ext lines take both values from the head settings, whatever
                        ' ConType is.
                        pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, iDirection * CSettings.HeadO, CSettings.HeadO)
                        pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                iDirection * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                    Case Orientation.Sill
                        Select Case ConType
                            Case ConstructionType.HeadJamb
                                ' A Sill line uses the sill offset and thickness for the signed
                                ' first value.
                                pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, iDirection * CSettings.SillO, _
                                        CSettings.HeadO)
                                pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                        iDirection * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                            Case ConstructionType.JambJamb
                            Case ConstructionType.HeadHead
                                ' HeadHead on a Sill line puts both thicknesses on the line point
                                ' and offsets alone on the arc point, as in the side-line HeadHead
                                ' arm.
                                pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                        iDirection * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                                pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                        iDirection * CSettings.SillO, CSettings.HeadO)
                            ' Parapet keeps SillO on the line point and adds SillT only on the arc
                            ' point. Both calls pass HeadO + HeadT as the second value.
                            Case ConstructionType.Parapet
                                pntLineConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, iDirection * CSettings.SillO, _
                                        CSettings.HeadO + CSettings.HeadT)
                                pntArcConn = GetConnectionLoc(oLineCompSeg, oArcCompSeg, _
                                        iDirection * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        End Select
                End Select

                ' The distance between the two points drives the cut angle below. Example: points
                ' (0, 0) and (3, 4) give Sqrt(9 + 16) = 5.
                sngJambLength = Sqrt(((pntLineConn.X - pntArcConn.X) ^ 2) + _
                        ((pntLineConn.Y - pntArcConn.Y) ^ 2))
                ' A zero distance would divide by zero in the ratio, so it yields a cut angle of 0
                ' instead. Both points stay as constructed when the branch above assigned neither
                ' of them, for example a Sill line with JambJamb or any line with Parapet outside
                ' the Sill case.
                If sngJambLength > 0 Then
                    ' An orientation not listed here, for example Other, leaves InnerJoineryAngle
                    ' at the joinery angle found in the first step.
                    Select Case oLineCompSeg.Orientation
                        Case Orientation.Head, Orientation.Ext
                            ' The cut angle is the angle whose cosine is thickness over distance,
                            ' so the distance has to be at least the thickness. Example: HeadT 2.5
                            ' with a distance of 5 gives Acos(0.5) = 1.0472 rad, which is 60
                            ' degrees. A thickness equal to the distance gives 0. A larger
                            ' thickness gives a ratio above 1, and Math.Acos returns NaN for that.
                            InnerJoineryAngle = Acos(CSettings.HeadT / sngJambLength)
                        ' Top lines use SideT, matching the SideO and SideT offsets used for Top
                        ' lines above. Example: SideT 1 with a distance of 2 gives Acos(0.5),
                        ' about 1.0472 rad.
                        Case Orientation.Top
                            InnerJoineryAngle = Acos(CSettings.SideT / sngJambLength)
                        ' Left and Right lines use their own thickness, paired with the offsets
                        ' read for them when the points were built.
                        Case Orientation.Left
                            InnerJoineryAngle = Acos(CSettings.LeftSideT / sngJambLength)
                        Case Orientation.Right
                            InnerJoineryAngle = Acos(CSettings.RightSideT / sngJambLength)
                        Case Orientation.Sill
                            ' Example: SillT 1.5 with a distance of 1.5 gives Acos(1) = 0, a
                            ' square cut.
                            InnerJoineryAngle = Acos(CSettings.SillT / sngJambLength)
                    End Select
                Else
                    InnerJoineryAngle = 0
                End If

                ' Only oCompSeg1 receives the computed angle, and only on one end. A StartCutAngle
                ' of 0 or more sends the angle to EndCutAngle; a negative StartCutAngle is
                ' overwritten. oCompSeg2 keeps its cut angles.
                If oCompSeg1.StartCutAngle >= 0 Then
                    ' The test reads oCompSeg1 whether it holds the line or the arc. Example: a
                    ' StartCutAngle of 0.2 stays and EndCutAngle takes the computed angle, while a
                    ' StartCutAngle of -1 is replaced by it.
                    oCompSeg1.EndCutAngle = InnerJoineryAngle
                Else
                    oCompSeg1.StartCutAngle = InnerJoineryAngle
                End If
            End If

            ' Cut angles reach the caller through the ByRef segments; the returned array carries
            ' only the two offsets.
            Return Settings

        End Function

    End Class

#End Region

End Class
