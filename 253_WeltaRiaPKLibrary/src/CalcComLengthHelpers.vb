' Computes the cut angles at the joint where two component segments (straight lines or radius
' arcs) meet, and stores them on those segments. CalculateLineCutAngle derives angles directly
' from the joinery angle and from which endpoints coincide. CalculateCutAngleBetweenPoints is the
' fuller path. It asks GetLineCutAnglePoints for an exterior and an interior point across the
' joint, built from per-orientation CompSettings offsets through GetExteriorEdgeOffset,
' GetInteriorEdgeOffset and GetConnectionLoc. It turns their spacing and the member thickness into
' an angle, then uses ExteriorEdgeToCutEndIsObtuse to classify it. When the first segment is an
' arc, it adds tangent-based angles via GetRadiusCutAnglePoints and GetRadiusCutAngleFromTangent.
' Every method is Shared, so results live only on the CompSegment objects passed in.
Imports System.Math

Imports WeltaRia

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region " public classes "

    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

#Region "Variables"


#End Region

#Region " Private methods "
        ''' <summary>
        ''' Sets cut angles on both segments from JoineryAngle alone. It first finds which pair of
        ''' endpoints forms the joint, then writes the start angle on one segment and the end angle
        ''' on the other. Mitered joints split the angle; every other construction uses the
        ''' deviation from a right angle.
        ''' </summary>
        Private Shared Sub CalculateLineCutAngle(ByRef oCompSeg1 As CompSegment, _
              ByRef oCompSeg2 As CompSegment, _
              ByVal CSettings As CompSettings, _
              ByVal oCompSeg1First As Boolean, _
              ByVal Construction As ConstructionType, ByVal JoineryAngle As Single)

            ' ThirtySecondLine serves as the per-axis tolerance for deciding that two endpoints
            ' coincide. The comparisons are strict, so a difference of exactly that amount on
            ' either axis counts as not touching.
            Dim ThirtySeconds As Single
            ThirtySeconds = ThirtySecondLine

            ' For a miter each side takes half of the joint, so the cut is Pi/2 - JoineryAngle/2.
            ' For example, a square corner with JoineryAngle = Pi/2 gives Pi/2 - Pi/4 = Pi/4 on
            ' both segments.
            If Construction = ConstructionType.Mitered Then

                'join line
                If oCompSeg1.LineSeg.StartX + ThirtySeconds > oCompSeg2.LineSeg.EndX And _
                   oCompSeg1.LineSeg.StartX - ThirtySeconds < oCompSeg2.LineSeg.EndX And _
                   oCompSeg1.LineSeg.StartY + ThirtySeconds > oCompSeg2.LineSeg.EndY And _
                   oCompSeg1.LineSeg.StartY - ThirtySeconds < oCompSeg2.LineSeg.EndY Then

                    'second point is the start point of first
                    oCompSeg1.StartCutAngle = Pi / 2.0# - (JoineryAngle / 2.0#)
                    oCompSeg2.EndCutAngle = Pi / 2.0# - (JoineryAngle / 2.0#)
                Else
                    ' When seg1's start is not within tolerance of seg2's end, the joint is
                    ' assumed to be seg1's end against seg2's start. No tolerance check is made on
                    ' that pairing.
                    oCompSeg2.StartCutAngle = Pi / 2.0# - (JoineryAngle / 2.0#)
                    oCompSeg1.EndCutAngle = Pi / 2.0# - (JoineryAngle / 2.0#)
                End If
            Else
                ' Same endpoint test as the miter branch, but here the cut angle is the distance
                ' of the joinery angle from a right angle, and obtuse joints are flagged.
                If oCompSeg1.LineSeg.StartX + ThirtySeconds > oCompSeg2.LineSeg.EndX And _
                        oCompSeg1.LineSeg.StartX - ThirtySeconds < oCompSeg2.LineSeg.EndX And _
                        oCompSeg1.LineSeg.StartY + ThirtySeconds > oCompSeg2.LineSeg.EndY And _
                        oCompSeg1.LineSeg.StartY - ThirtySeconds < oCompSeg2.LineSeg.EndY Then
                    ' The obtuse flags are set only when the joinery angle exceeds Pi/2 by more
                    ' than 0.0001. They go on both the segment and its work point, so both the
                    ' segment and the machining end carry the flag. For example, 120 degrees
                    ' (2Pi/3) sets them, while 90 degrees does not.
                    If JoineryAngle - Pi / 2 > 0.0001 Then
                        oCompSeg2.EndCutAngleObtuse = True
                        oCompSeg1.StartCutAngleObtuse = True
                        oCompSeg1.EndWorkStartPoint.CutAngleObtuse = True
                        oCompSeg2.EndWorkEndPoint.CutAngleObtuse = True
                    End If
                    ' The Abs makes the stored angle positive on either side of a right angle.
                    ' 2Pi/3 and Pi/3 both give Pi/6, and the obtuse flags above are what tell the
                    ' two apart.
                    oCompSeg1.StartCutAngle = Math.Abs(JoineryAngle - Pi / 2)
                    oCompSeg2.EndCutAngle = Math.Abs(JoineryAngle - Pi / 2)
                Else
                    ' Mirror of the branch above for the seg1-end / seg2-start pairing: the flags
                    ' and angles go on seg2's start and seg1's end.
                    If JoineryAngle - Pi / 2 > 0.0001 Then
                        oCompSeg2.StartCutAngleObtuse = True
                        oCompSeg1.EndCutAngleObtuse = True
                        oCompSeg2.EndWorkStartPoint.CutAngleObtuse = True
                        oCompSeg1.EndWorkEndPoint.CutAngleObtuse = True
                    End If
                    oCompSeg2.StartCutAngle = Math.Abs(JoineryAngle - Pi / 2)
                    oCompSeg1.EndCutAngle = Math.Abs(JoineryAngle - Pi / 2)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Returns, through oPoint1 and oPoint2, the exterior-edge and interior-edge points of the
        ''' joint, measured on the line segment. Each point is located by GetConnectionLoc from two
        ''' offsets: the first along the current component, the second along the other. The offsets
        ''' are chosen by orientation and construction. Points that no branch assigns keep the
        ''' values the caller passed in.
        ''' </summary>
        Private Shared Sub GetLineCutAnglePoints(ByRef oCompSeg1 As CompSegment, _
                      ByRef oCompSeg2 As CompSegment, _
                      ByVal CSettings As CompSettings, _
                      ByVal oCompSeg1First As Boolean, _
                      ByVal Construction As ConstructionType, ByVal JoineryAngle As Single, _
                      ByRef oPoint1 As Point, _
                      ByRef oPoint2 As Point)

            Dim CurrentComponent As CompSegment
            Dim OtherComponent As CompSegment


            CurrentComponent = oCompSeg1
            OtherComponent = oCompSeg2

            ' Acts as a sign multiplier on every first offset passed to GetConnectionLoc. It
            ' becomes -1 when the line had to be reversed, so offsets are measured back along the
            ' flipped direction.
            Dim CurrentComponentFirst As Integer = 1

            ' The line segment is preferred as the current component. If seg1 is not a line, seg2
            ' is used when it is a line or a radius. When neither applies, the defaults set just
            ' above (seg1 current) remain.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                CurrentComponent = oCompSeg1
                OtherComponent = oCompSeg2
                'offset start and end dist from start and end to go from the exterior edge
                'to the interior edge
                If oCompSeg1First = False Then
                    ' seg1 is stored reversed when it does not come first, so that its start lies
                    ' at the joint. Seg and LineSeg are both replaced so later reads of either see
                    ' the flipped line.
                    CurrentComponent.Seg = New LineSegment(CurrentComponent.LineSeg.EndX, _
                            CurrentComponent.LineSeg.EndY, CurrentComponent.LineSeg.StartX, CurrentComponent.LineSeg.StartY)

                    CurrentComponent.LineSeg = CurrentComponent.Seg

                    CurrentComponentFirst = -1

                End If
            ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                'always get line


                OtherComponent = oCompSeg1
                CurrentComponent = oCompSeg2

                ' The opposite rule from seg1: seg2 is reversed when seg1 comes first, because
                ' then seg2's end would otherwise face the joint.
                If oCompSeg1First = True Then


                    CurrentComponent.Seg = New LineSegment(CurrentComponent.LineSeg.EndX, _
                            CurrentComponent.LineSeg.EndY, CurrentComponent.LineSeg.StartX, CurrentComponent.LineSeg.StartY)

                    CurrentComponent.LineSeg = CurrentComponent.Seg

                    CurrentComponentFirst = -1

                End If

            ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then


                ' When neither segment is a line but seg2 is an arc, the arc becomes the current
                ' component. No reversal is done and the sign stays +1.
                OtherComponent = oCompSeg1
                CurrentComponent = oCompSeg2

            End If

            ' The first pass picks offsets by the current component's orientation. Side-type
            ' members (Left, Right, Head) choose the side-specific O and T values from CSettings.
            ' Hook and Jack always use head values, and Bottom uses sill values.
            Select Case CurrentComponent.Orientation
                Case Orientation.Right, Orientation.Left, Orientation.Head

                    Select Case Construction
                        ' One-and-a-half and one-and-a-quarter keep the second offset at HeadO for
                        ' both points. Only the offset along the current component differs, by the
                        ' side thickness T between exterior and interior.
                        Case ConstructionType.OneAndHalf, ConstructionType.OneAndOneQuarter
                            'for one and halfs and one and quarters the exterior edge (for the non tenoned edge) will be in the toassure orientation

                            ' in toassure vertical this leads to everything being shifted toward the head (tenoned side) edge of both components
                            If CurrentComponent.Orientation = Orientation.Left Then
                                oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * (CSettings.LeftSideO + CSettings.LeftSideT), _
                                    CSettings.HeadO)
                                oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * CSettings.LeftSideO, _
                                    CSettings.HeadO)
                            ElseIf CurrentComponent.Orientation = Orientation.Right Then
                                oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * (CSettings.RightSideO + CSettings.RightSideT), _
                                    CSettings.HeadO)
                                oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * CSettings.RightSideO, _
                                    CSettings.HeadO)
                            Else
                                oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * (CSettings.SideO + CSettings.SideT), _
                                    CSettings.HeadO)
                                oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * CSettings.SideO, _
                                    CSettings.HeadO)

                            End If
                        ' Exact construction measures the second offset from the far side of the
                        ' head, HeadO + HeadT, for both points.
                        Case ConstructionType.Exact
                            If CurrentComponent.Orientation = Orientation.Left Then
                                oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * (CSettings.LeftSideO + CSettings.LeftSideT), _
                                    CSettings.HeadO + CSettings.HeadT)
                                oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * CSettings.LeftSideO, _
                                    CSettings.HeadO + CSettings.HeadT)
                            ElseIf CurrentComponent.Orientation = Orientation.Right Then
                                oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * (CSettings.RightSideO + CSettings.RightSideT), _
                                    CSettings.HeadO + CSettings.HeadT)
                                oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * CSettings.RightSideO, _
                                    CSettings.HeadO + CSettings.HeadT)
                            Else
                                oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * (CSettings.SideO + CSettings.SideT), _
                                    CSettings.HeadO + CSettings.HeadT)
                                oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * CSettings.SideO, _
                                    CSettings.HeadO + CSettings.HeadT)
                            End If

                        ' Butted side members assign nothing here, so unless a later block sets
                        ' them, the points stay as passed in.
                        Case ConstructionType.Butted

                        Case ConstructionType.Mitered
                            'if butt back off by tenon amount
                            'otherwise use head sill offset
                            If JoineryAngle = CSng(Pi) Then
                                ' if joinery angle is 180 then offset based on tenon amount
                                oPoint1.X = 0
                                oPoint1.Y = 0

                                ' At a straight 180-degree miter, the points are not located
                                ' through GetConnectionLoc. oPoint1 is the origin and oPoint2 is
                                ' the thickness along X, so their distance equals that thickness.
                                ' For example, with a Left member, LeftSideT over LeftSideT gives
                                ' a cosine of 1 in the caller and a cut angle of 0.
                                If CurrentComponent.Orientation = Orientation.Left Then
                                    oPoint2.X = CSettings.LeftSideT
                                ElseIf CurrentComponent.Orientation = Orientation.Right Then
                                    oPoint2.X = CSettings.RightSideT
                                Else
                                    oPoint2.X = CSettings.SideT
                                End If
                                oPoint2.Y = 0
                            Else
                                ' At other miter angles, the exterior point is offset by O + T on
                                ' both members, while the interior point uses only the O values.
                                If CurrentComponent.Orientation = Orientation.Left Then
                                    oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                    CurrentComponentFirst * (CSettings.LeftSideO + CSettings.LeftSideT), _
                                    CSettings.HeadO + CSettings.HeadT)
                                    oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                        CurrentComponentFirst * CSettings.LeftSideO, _
                                        CSettings.HeadO)
                                ElseIf CurrentComponent.Orientation = Orientation.Right Then
                                    oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                        CurrentComponentFirst * (CSettings.RightSideO + CSettings.RightSideT), _
                                        CSettings.HeadO + CSettings.HeadT)
                                    oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                        CurrentComponentFirst * CSettings.RightSideO, _
                                        CSettings.HeadO)


                                Else
                                    oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                        CurrentComponentFirst * (CSettings.SideO + CSettings.SideT), _
                                        CSettings.HeadO + CSettings.HeadT)
                                    oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                        CurrentComponentFirst * CSettings.SideO, _
                                        CSettings.HeadO)
                                End If

                            End If

                    End Select
                ' Hook and Jack members offset both axes by head values: HeadO + HeadT for the
                ' exterior point and HeadO for the interior point.
                Case Orientation.Hook, Orientation.Jack
                    oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                        CurrentComponentFirst * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                    oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                        CurrentComponentFirst * CSettings.HeadO, CSettings.HeadO)
                Case Orientation.Bottom
                    Select Case Construction
                        Case ConstructionType.OneAndHalf, ConstructionType.OneAndOneQuarter
                            oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                CurrentComponentFirst * (CSettings.SillO + CSettings.SillT), _
                                CSettings.HeadO)
                            oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                CurrentComponentFirst * CSettings.SillO, _
                                CSettings.HeadO)
                        ' Exact construction on a Bottom member assigns neither point.
                        Case ConstructionType.Exact

                        Case ConstructionType.Butted

                            oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                CurrentComponentFirst * (CSettings.SillO + CSettings.SillT), _
                                CSettings.HeadO + CSettings.HeadT)
                            oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                CurrentComponentFirst * CSettings.SillO, _
                                CSettings.HeadO + CSettings.HeadT)

                        Case ConstructionType.Mitered
                            oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                CurrentComponentFirst * (CSettings.SillO + CSettings.SillT), _
                                CSettings.HeadO + CSettings.HeadT)
                            oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                CurrentComponentFirst * CSettings.SillO, _
                                CSettings.HeadO)
                    End Select
            End Select

            ' This pass runs after the orientation pass, and its assignments replace earlier ones.
            ' That always happens for Mitered, and for ScarfMortised whenever one of its inner
            ' cases matches. Offsets here come from the edge-offset helpers rather than from
            ' direct CSettings arithmetic.
            Select Case Construction
                Case ConstructionType.ScarfMortised
                    Select Case oCompSeg1.Seg.SegmentType
                        'Scarf mortise only applies between rad and lines not lines and lines
                        Case SegmentTypes.Radius
                            ' For a radius seg1, points are set only when seg1 is a Head and seg2
                            ' is Bottom, Left, Head or Right. The current component's exterior
                            ' offset is taken on its tenon side, and the other component supplies
                            ' the exterior or interior edge without the tenon adjustment.
                            Select Case oCompSeg1.Orientation
                                Case Orientation.Head
                                    Select Case oCompSeg2.Orientation
                                        Case Orientation.Bottom, Orientation.Left, Orientation.Head, Orientation.Right
                                            oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                                                   CurrentComponentFirst * GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction, True), _
                                                                   GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False))
                                            oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                                                   CurrentComponentFirst * GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction, True), _
                                                                   GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False))
                                    End Select
                            End Select

                        ' When seg1 is a line, the current component supplies exterior or interior
                        ' offsets without the tenon adjustment. The other component supplies its
                        ' tenon-side exterior offset for both points.
                        Case SegmentTypes.Line
                            oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                     CurrentComponentFirst * GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction, False), _
                                     GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, True))
                            oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                               CurrentComponentFirst * GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction, False), _
                                               GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, True))

                    End Select

                ' For a miter both points pair like with like: exterior with exterior, and
                ' interior with interior, neither using the tenon adjustment.
                Case ConstructionType.Mitered
                    oPoint1 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                     CurrentComponentFirst * GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction, False), _
                     GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False))
                    oPoint2 = GetConnectionLoc(CurrentComponent, OtherComponent, _
                                       CurrentComponentFirst * GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction, False), _
                                       GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False))
            End Select
        End Sub

        ''' <summary>
        ''' Main cut-angle routine for one end of oCompSeg1. It gets the exterior and interior joint
        ''' points and converts their separation into an angle using the butting member's thickness.
        ''' It tests whether the cut is obtuse and, for an arc, adds tangent-based angles. All
        ''' results are written to whichever end of oCompSeg1 is being cut; oCompSeg2 is only read
        ''' here.
        ''' </summary>
        Private Shared Sub CalculateCutAngleBetweenPoints(ByRef oCompSeg1 As CompSegment, _
                      ByRef oCompSeg2 As CompSegment, _
                      ByVal CSettings As CompSettings, _
                      ByVal oCompSeg1First As Boolean, _
                      ByVal Construction As ConstructionType, ByVal JoineryAngle As Single)
            Dim CutAngle As Single
            Dim Obtuse As Boolean

            Dim ExteriorPt As Point
            Dim InteriorPt As Point
            Dim RadExteriorPt As Point
            Dim RadInteriorPt As Point
            Dim CutDimension As Double
            Dim RadCutAngle As Double, RadSegCutAngle As Double, JointSegCutAngle As Double

            CutAngle = 0.0!
            RadCutAngle = 0.0#
            RadSegCutAngle = 0.0#
            JointSegCutAngle = 0.0#
            Obtuse = False

            CutAngle = JoineryAngle

            Dim ButtSeg As CompSegment, OtherComponent As CompSegment


            ' ButtSeg follows the same preference as GetLineCutAnglePoints: a line first,
            ' otherwise seg2. Its orientation decides which thickness is compared with the cut
            ' length.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                ButtSeg = oCompSeg1
                OtherComponent = oCompSeg2

            ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                OtherComponent = oCompSeg1
                ButtSeg = oCompSeg2
            Else
                OtherComponent = oCompSeg1
                ButtSeg = oCompSeg2
            End If

            ' The exterior point lands in ExteriorPt and the interior point in InteriorPt.
            GetLineCutAnglePoints(oCompSeg1, oCompSeg2, CSettings, oCompSeg1First, Construction, JoineryAngle, _
                ExteriorPt, InteriorPt)

            ' This is the straight-line distance between the two edge points, which is the length
            ' of the cut across the member.
            CutDimension = Math.Sqrt((ExteriorPt.X - InteriorPt.X) ^ 2.0# + (ExteriorPt.Y - InteriorPt.Y) ^ 2.0#)

            ' Coincident points give a zero length, so no ratio is formed and the cut angle is 0.
            If CutDimension > 0 Then
                ' The thickness divided by the cut length is treated as the cosine of the cut
                ' angle. For example, HeadT = 1 with a cut length of 2 gives 0.5. An orientation
                ' not listed, such as Interior, leaves the ratio at 0, which Acos turns into Pi/2.
                Select Case ButtSeg.Orientation
                    Case Orientation.Head, Orientation.Hook, Orientation.Jack
                        JointSegCutAngle = (CSettings.HeadT / CutDimension)
                    Case Orientation.Left
                        JointSegCutAngle = (CSettings.LeftSideT / CutDimension)
                    Case Orientation.Right
                        JointSegCutAngle = (CSettings.RightSideT / CutDimension)
                    Case Orientation.Bottom
                        JointSegCutAngle = CSettings.SillT / CutDimension
                End Select

                'get rid of possible rounding issues when cut angles are small
                If Math.Abs(1.0# - Math.Abs(JointSegCutAngle)) < 0.0001 Then
                    'angles are higher than +1 or -1
                    If Math.Abs(JointSegCutAngle) - 1.0# > 0.0# Then
                        ' Only ratios that overshoot +1 or -1 by less than 0.0001 are clamped,
                        ' because Acos of a value outside [-1, 1] returns NaN. For example,
                        ' 1.00005 becomes 1 and yields an angle of 0.
                        If JointSegCutAngle > 0 Then
                            JointSegCutAngle = 1.0#
                        Else
                            JointSegCutAngle = -1.0#
                        End If

                    End If
                End If
                ' The Acos result is in radians, between 0 and Pi. For example, a ratio of 0.5
                ' gives about 1.047 (Pi/3).
                CutAngle = System.Convert.ToSingle(Math.Acos(JointSegCutAngle))
                ' The obtuse test is always made against oCompSeg1, even when ButtSeg is seg2.
                Obtuse = ExteriorEdgeToCutEndIsObtuse(oCompSeg1, ExteriorPt, InteriorPt)
            Else
                CutAngle = 0.0!
            End If

            ' Two arcs meeting get a zero line cut angle, but the edge points and obtuse flag
            ' computed above are still stored.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius AndAlso oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                CutAngle = 0.0!
            End If

            ' Tangent-based angles exist only when seg1 is an arc. Note the argument order:
            ' RadSegCutAngle receives the interior-to-exterior angle and RadCutAngle the
            ' exterior-to-interior angle.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Then
                GetRadiusCutAnglePoints(oCompSeg1, oCompSeg2, CSettings, oCompSeg1First, Construction, RadExteriorPt, RadInteriorPt)
                GetRadiusCutAngleFromTangent(oCompSeg1, RadSegCutAngle, RadCutAngle, New LineSegment(RadExteriorPt.X, RadExteriorPt.Y, RadInteriorPt.X, RadInteriorPt.Y))
            End If

            ' A non-negative StartCutAngle routes this result to the end fields. A negative one
            ' routes it to the start fields instead. Either way the matching work point also gets
            ' the obtuse flag and both edge points, converted to PointD.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = CutAngle
                oCompSeg1.LinealEndCutAngle = CutAngle
                oCompSeg1.EndCutAngleObtuse = Obtuse
                oCompSeg1.EndWorkEndPoint.CutAngleObtuse = Obtuse
                oCompSeg1.EndWorkEndPoint.CutAngleExteriorPoint = New PointD(ExteriorPt.X, ExteriorPt.Y)
                oCompSeg1.EndWorkEndPoint.CutAngleInteriorPoint = New PointD(InteriorPt.X, InteriorPt.Y)
                ' The radius fields are written only when a positive tangent angle was found, so
                ' line segments and zero results leave any earlier radius values in place.
                If RadCutAngle > 0.0# Then
                    oCompSeg1.RadiusEndCutAngle = RadCutAngle
                    oCompSeg1.EndWorkEndPoint.RadiusCutAngleExteriorToInterior = RadCutAngle
                    oCompSeg1.EndWorkEndPoint.RadiusCutAngleInteriorToExterior = RadSegCutAngle
                    oCompSeg1.EndWorkEndPoint.RadiusCutAngleExteriorPoint = RadExteriorPt
                    oCompSeg1.EndWorkEndPoint.RadiusCutAngleInteriorPoint = RadInteriorPt
                End If
            Else
                oCompSeg1.StartCutAngle = CutAngle
                oCompSeg1.LinealStartCutAngle = CutAngle
                oCompSeg1.StartCutAngleObtuse = Obtuse
                oCompSeg1.EndWorkStartPoint.CutAngleObtuse = Obtuse
                oCompSeg1.EndWorkStartPoint.CutAngleExteriorPoint = New PointD(ExteriorPt.X, ExteriorPt.Y)
                oCompSeg1.EndWorkStartPoint.CutAngleInteriorPoint = New PointD(InteriorPt.X, InteriorPt.Y)
                If RadCutAngle > 0.0# Then
                    oCompSeg1.RadiusStartCutAngle = RadCutAngle
                    oCompSeg1.EndWorkStartPoint.RadiusCutAngleExteriorToInterior = RadCutAngle
                    oCompSeg1.EndWorkStartPoint.RadiusCutAngleInteriorToExterior = RadSegCutAngle
                    oCompSeg1.EndWorkStartPoint.RadiusCutAngleExteriorPoint = RadExteriorPt
                    oCompSeg1.EndWorkStartPoint.RadiusCutAngleInteriorPoint = RadInteriorPt
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reports whether the cut, seen from the exterior edge point, opens wider than a right
        ''' angle toward the body of a line segment. Non-line segments always return False.
        ''' </summary>
        Private Shared Function ExteriorEdgeToCutEndIsObtuse(ByVal CurrentCompSeg As CompSegment, _
            ByVal ExteriorEdgePoint As Point, ByVal InteriorEdgePoint As Point) As Boolean

            Dim Obtuse As Boolean = False


            Dim ExteriorToInteriorOffset As New VectorComponent
            Dim ExteriorToCutEnd As New VectorComponent
            Dim SegmentEndProjection As New PointD
            Dim DotProduct As Double = 0.0#
            Dim Angle As Double = 0.0#

            If CurrentCompSeg.Seg.SegmentType = SegmentTypes.Line Then

                ExteriorToInteriorOffset.GenerateFromStartPointEndPoint( _
                    New PointD(ExteriorEdgePoint.X, ExteriorEdgePoint.Y), _
                    New PointD(InteriorEdgePoint.X, InteriorEdgePoint.Y))

                ' The segment endpoint farther from the exterior point is used as the reference,
                ' so the second vector runs from the joint back along the segment.
                If Math.Sqrt((ExteriorEdgePoint.X - CurrentCompSeg.Seg.GetStartPoint.X) ^ 2.0# + _
                             (ExteriorEdgePoint.Y - CurrentCompSeg.Seg.GetStartPoint.Y) ^ 2.0#) > _
                            Math.Sqrt((ExteriorEdgePoint.X - CurrentCompSeg.Seg.GetEndPoint.X) ^ 2.0# + _
                            (ExteriorEdgePoint.Y - CurrentCompSeg.Seg.GetEndPoint.Y) ^ 2.0#) Then

                    'greater distance from start point to exterior edge point, project from end
                    SegmentEndProjection = New PointD(CurrentCompSeg.Seg.GetStartPoint)
                Else
                    'greater distance from end point to exterior edge point, project from start
                    SegmentEndProjection = New PointD(CurrentCompSeg.Seg.GetEndPoint)

                End If

                ExteriorToCutEnd.GenerateFromStartPointEndPoint( _
                   New PointD(ExteriorEdgePoint.X, ExteriorEdgePoint.Y), _
                   SegmentEndProjection)

                ' This is the dot product of the exterior-to-far-end vector and the
                ' exterior-to-interior vector. For example, with the exterior point at (0.1,0),
                ' the far end at (10,0) and the interior point at (-1,1), the dot product is -9.9.
                ' Divided by the magnitudes 9.9 and sqrt(2), that gives -0.707, an angle of 3Pi/4,
                ' so the cut is obtuse.
                DotProduct = ExteriorToCutEnd.XComponent * ExteriorToInteriorOffset.XComponent + _
                             ExteriorToCutEnd.YComponent * ExteriorToInteriorOffset.YComponent

                Angle = Acos(DotProduct / (ExteriorToCutEnd.Magnitude * ExteriorToInteriorOffset.Magnitude))

                ' Angles within 0.0001 of Pi/2 count as square, not obtuse. Acos never returns a
                ' negative value, so the Abs calls do not change the result.
                If Math.Abs(Angle) > Pi / 2.0# AndAlso Math.Abs(Math.Abs(Angle) - Pi / 2.0#) > 0.0001 Then
                    Obtuse = True
                End If
            End If

            Return Obtuse
        End Function

        ''' <summary>
        ''' Measures the angle between the joint line and the arc's tangent at each end of the joint
        ''' line. Each angle comes from an isosceles triangle: two sides equal the joint length, one
        ''' along the joint and one along the tangent. The law of cosines on the third side then
        ''' gives the angle between them.
        ''' </summary>
        Private Shared Sub GetRadiusCutAngleFromTangent(ByVal RadiusSegment As CompSegment, _
            ByRef InteriorToExteriorCutAngle As Double, ByRef ExteriorToInteriorCutAngle As Double, _
            ByVal JointLine As LineSegment)

            'do the angles first
            Dim BackCenterDistance As Double
            Dim FrontCenterDistance As Double
            Dim CenterToExtCutAngleVector As Double

            Dim IntCutPoint As New PointD
            Dim CenterToJointVector As New VectorComponent
            Dim TangentPoint As New PointD

            Dim CutDimension As Single = 0.0!

            Dim StartToInt As Double
            Dim EndToInt As Double

            BackCenterDistance = 0.0#
            FrontCenterDistance = 0.0#
            CenterToExtCutAngleVector = 0.0#

            ExteriorToInteriorCutAngle = 0.0#
            InteriorToExteriorCutAngle = 0.0#

            ' The joint line's start is treated as the point on the arc, and the first vector runs
            ' from the arc centre to it.
            TangentPoint = New PointD(JointLine.StartX, JointLine.StartY)
            CenterToJointVector.GenerateFromStartPointEndPoint(New PointD( _
                    RadiusSegment.RadSeg.CenterX, RadiusSegment.RadSeg.CenterY), _
                    TangentPoint)

            ' will use distance method to determine if center is outside

            StartToInt = Math.Sqrt((TangentPoint.X - RadiusSegment.RadSeg.GetStartPoint.X) ^ 2.0# + _
                                     (TangentPoint.Y - RadiusSegment.RadSeg.GetStartPoint.Y) ^ 2.0#)
            EndToInt = Math.Sqrt((TangentPoint.X - RadiusSegment.RadSeg.GetEndPoint.X) ^ 2.0# + _
                                     (TangentPoint.Y - RadiusSegment.RadSeg.GetEndPoint.Y) ^ 2.0#)

            ' Which arc endpoint lies nearer the joint start decides whether the radial vector is
            ' turned by -Pi/2 or +Pi/2. This makes it point along the tangent in a consistent
            ' sense.
            If EndToInt > StartToInt Then
                'distance from start to int is less than the end to int, we are looking for cut angles not exactly parallel with header
                CenterToJointVector.Direction = CenterToJointVector.AbsoluteDirection - Pi / 2.0
            Else
                CenterToJointVector.Direction = CenterToJointVector.AbsoluteDirection + Pi / 2.0
            End If
            ' The tangent vector is given the joint line's length and laid off from the joint
            ' start. Both triangle legs then equal that length.
            CenterToJointVector.Magnitude = JointLine.Length

            IntCutPoint = CenterToJointVector.GetDestinationPoint(New PointD(JointLine.StartX, JointLine.StartY))

            BackCenterDistance = JointLine.Length
            FrontCenterDistance = JointLine.Length
            CenterToExtCutAngleVector = Math.Sqrt((JointLine.EndX - IntCutPoint.X) ^ 2.0# + (JointLine.EndY - IntCutPoint.Y) ^ 2.0#)

            ' Law of cosines with legs L and L and base c: cos = (2L^2 - c^2) / (2L^2). For
            ' example, a base of 0 gives 0 (joint along the tangent), and a base of L*sqrt(2)
            ' gives Pi/2.
            ExteriorToInteriorCutAngle = Math.Acos((BackCenterDistance ^ 2.0# + FrontCenterDistance ^ 2.0# - CenterToExtCutAngleVector ^ 2.0#) / (2.0# * BackCenterDistance * FrontCenterDistance))

            'Interior to Exterior cut angle
            CenterToJointVector.GenerateFromStartPointEndPoint(New PointD(RadiusSegment.RadSeg.CenterX, RadiusSegment.RadSeg.CenterY), New PointD(JointLine.EndX, JointLine.EndY))
            ' The second angle repeats the construction from the joint line's end, with a new
            ' radial vector from the centre to that end.
            CenterToJointVector.Magnitude = JointLine.Length

            ' The turn direction reuses the start/end distances measured from the joint start, so
            ' both tangents rotate the same way.
            If EndToInt > StartToInt Then
                'distance from start to int is less than the end to int, we are looking for cut angles not exactly parallel with header
                CenterToJointVector.Direction = CenterToJointVector.AbsoluteDirection - Pi / 2.0
            Else
                CenterToJointVector.Direction = CenterToJointVector.AbsoluteDirection + Pi / 2.0
            End If

            IntCutPoint = CenterToJointVector.GetDestinationPoint(New PointD(JointLine.EndX, JointLine.EndY))

            BackCenterDistance = JointLine.Length
            FrontCenterDistance = JointLine.Length
            CenterToExtCutAngleVector = Math.Sqrt((JointLine.StartX - IntCutPoint.X) ^ 2.0# + (JointLine.StartY - IntCutPoint.Y) ^ 2.0#)

            ' This angle is measured at the joint's end point, with the base running back to the
            ' joint start.
            InteriorToExteriorCutAngle = Math.Acos((BackCenterDistance ^ 2.0# + FrontCenterDistance ^ 2.0# - CenterToExtCutAngleVector ^ 2.0#) / (2.0# * BackCenterDistance * FrontCenterDistance))

        End Sub

        ''' <summary>
        ''' Returns, through oPoint1 and oPoint2, the exterior-edge and interior-edge points for a
        ''' joint involving an arc. Unlike GetLineCutAnglePoints, here the line is the other
        ''' component and the arc is the current one. GetConnectionLoc therefore receives the line
        ''' first. Points are set only for a Head arc or for ScarfMortised construction; otherwise
        ''' the caller's values remain.
        ''' </summary>
        Private Shared Sub GetRadiusCutAnglePoints(ByRef oCompSeg1 As CompSegment, _
                                ByRef oCompSeg2 As CompSegment, _
                                ByVal CSettings As CompSettings, _
                                ByVal oCompSeg1First As Boolean, _
                                ByVal Construction As ConstructionType, _
                                ByRef oPoint1 As Point, _
                                ByRef oPoint2 As Point)

            Dim CurrentComponent As CompSegment
            Dim OtherComponent As CompSegment

            Dim CurrentComponentFirst As Integer = 1

            ' A line in seg1 is reversed when seg1 does not come first, and a line in seg2 is
            ' reversed when seg1 does come first. Either reversal flips the sign applied to the
            ' line offset.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                'get the line component
                OtherComponent = oCompSeg1
                CurrentComponent = oCompSeg2

                If oCompSeg1First = False Then
                    OtherComponent.Seg = New LineSegment(OtherComponent.LineSeg.EndX, _
                                                                  OtherComponent.LineSeg.EndY, OtherComponent.LineSeg.StartX, OtherComponent.LineSeg.StartY)

                    OtherComponent.LineSeg = OtherComponent.Seg
                    CurrentComponentFirst = -1
                End If
            ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                'always get the line component
                CurrentComponent = oCompSeg1
                OtherComponent = oCompSeg2

                If oCompSeg1First = True Then
                    OtherComponent.Seg = New LineSegment(OtherComponent.LineSeg.EndX, _
                                                                  OtherComponent.LineSeg.EndY, OtherComponent.LineSeg.StartX, OtherComponent.LineSeg.StartY)

                    OtherComponent.LineSeg = OtherComponent.Seg


                    CurrentComponentFirst = -1

                End If
            Else
                'return the radiuii as they appear
                CurrentComponent = oCompSeg1
                OtherComponent = oCompSeg2

            End If

            ' Only a Head current component is handled here, and only when the other member is one
            ' of the listed orientations.
            Select Case CurrentComponent.Orientation
                Case Orientation.Head
                    Select Case OtherComponent.Orientation
                        Case Orientation.Bottom, Orientation.Left, Orientation.Right
                            Select Case Construction
                                ' For one-and-a-half and one-and-a-quarter, both points sit on the
                                ' line's exterior edge and differ only by the arc's exterior or
                                ' interior offset.
                                Case ConstructionType.OneAndHalf, ConstructionType.OneAndOneQuarter
                                    oPoint1 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                        CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                        GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                    oPoint2 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                        CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                        GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                ' Butted and Exact move both points to the line's interior edge
                                ' instead.
                                Case ConstructionType.Butted, ConstructionType.Exact
                                    oPoint1 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                        CurrentComponentFirst * GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                        GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                    oPoint2 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                        CurrentComponentFirst * GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                        GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                ' Any other construction pairs like with like: exterior with
                                ' exterior for oPoint1, interior with interior for oPoint2.
                                Case Else
                                    oPoint1 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                        CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                        GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                    oPoint2 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                        CurrentComponentFirst * GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                        GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction))

                            End Select

                        Case Orientation.Head, Orientation.Hook, Orientation.Jack
                            Select Case Construction
                                Case ConstructionType.OneAndHalf, ConstructionType.Exact, ConstructionType.OneAndOneQuarter
                                    ' When the other member is a head-type member, seg1 coming
                                    ' first selects the line's exterior edge; otherwise its
                                    ' interior edge is used.
                                    If oCompSeg1First = True Then
                                        oPoint1 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                            CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                            GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                        oPoint2 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                            CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                            GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                    Else
                                        oPoint1 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                            CurrentComponentFirst * GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                            GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                        oPoint2 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                            CurrentComponentFirst * GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                            GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                    End If
                                    'scarf end mortise is treated differently, it is handled with scarf seg1
                                Case ConstructionType.Mitered
                                    oPoint1 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                       CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                       GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                                    oPoint2 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                        CurrentComponentFirst * GetInteriorEdgeOffset(OtherComponent, CSettings, Construction, False), _
                                        GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                            End Select

                    End Select

            End Select

            ' ScarfMortised replaces whatever was set above for every orientation. The line
            ' contributes its tenon-side exterior offset to both points, while the arc supplies
            ' its exterior and interior edges.
            Select Case Construction
                Case ConstructionType.ScarfMortised
                    oPoint1 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                                CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, True), _
                                                GetExteriorEdgeOffset(CurrentComponent, CSettings, Construction))
                    oPoint2 = GetConnectionLoc(OtherComponent, CurrentComponent, _
                                               CurrentComponentFirst * GetExteriorEdgeOffset(OtherComponent, CSettings, Construction, True), _
                                               GetInteriorEdgeOffset(CurrentComponent, CSettings, Construction))

            End Select


        End Sub

        ''' <summary>
        ''' Returns the offset to a component's interior edge, which is the O value for its
        ''' orientation. Head, Jack, Hook and Interior share the head values, and every other
        ''' orientation uses the sill values. On the tenon side of a ScarfMortised joint, the
        ''' matching tenon offset is subtracted.
        ''' </summary>
        Private Shared Function GetInteriorEdgeOffset(ByVal oCompSeg As CompSegment, ByVal CSettings As CompSettings, ByVal Construction As ConstructionType, Optional ByVal TenonSide As Boolean = False) _
           As Single
            Dim CurrentComponentInteriorEdgeOffset As Single = 0.0!
            Select Case oCompSeg.Orientation
                Case Orientation.Left
                    CurrentComponentInteriorEdgeOffset = CSettings.LeftSideO
                    ' The tenon adjustment applies only when both ScarfMortised and TenonSide
                    ' hold. Callers that omit TenonSide get the plain offset.
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentInteriorEdgeOffset -= CSettings.TenonLeftSideO
                        End If
                    End If
                Case Orientation.Right
                    CurrentComponentInteriorEdgeOffset = CSettings.RightSideO
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentInteriorEdgeOffset -= CSettings.TenonRightSideO
                        End If
                    End If
                Case Orientation.Head, Orientation.Jack, Orientation.Hook, Orientation.Interior
                    CurrentComponentInteriorEdgeOffset = CSettings.HeadO
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentInteriorEdgeOffset -= CSettings.TenonHeadO
                        End If
                    End If
                ' Case Else covers Bottom and any orientation not listed above, so those members
                ' all take sill settings.
                Case Else
                    CurrentComponentInteriorEdgeOffset = CSettings.SillO
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentInteriorEdgeOffset -= CSettings.TenonSillO
                        End If
                    End If
            End Select

            Return CurrentComponentInteriorEdgeOffset
        End Function


        ''' <summary>
        ''' Returns the offset to a component's exterior edge, which is O + T for its orientation.
        ''' On a ScarfMortised tenon side, the tenon offset is added, which widens the span from the
        ''' interior offset by twice the tenon offset. For example, LeftSideO 0.5, LeftSideT 1.5 and
        ''' TenonLeftSideO 0.25 give an exterior offset of 2.25 against an interior offset of 0.25.
        ''' </summary>
        Private Shared Function GetExteriorEdgeOffset(ByVal oCompSeg As CompSegment, ByVal CSettings As CompSettings, ByVal Construction As ConstructionType, Optional ByVal TenonSide As Boolean = False) _
            As Single
            Dim CurrentComponentExteriorEdgeOffset As Single = 0.0!
            Select Case oCompSeg.Orientation
                Case Orientation.Left
                    CurrentComponentExteriorEdgeOffset = CSettings.LeftSideO + CSettings.LeftSideT
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentExteriorEdgeOffset += CSettings.TenonLeftSideO
                        End If
                    End If
                Case Orientation.Right
                    CurrentComponentExteriorEdgeOffset = CSettings.RightSideO + CSettings.RightSideT
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentExteriorEdgeOffset += CSettings.TenonRightSideO
                        End If
                    End If
                Case Orientation.Head, Orientation.Jack, Orientation.Hook, Orientation.Interior
                    CurrentComponentExteriorEdgeOffset = CSettings.HeadO + CSettings.HeadT
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentExteriorEdgeOffset += CSettings.TenonHeadO
                        End If
                    End If
                Case Else
                    CurrentComponentExteriorEdgeOffset = CSettings.SillO + CSettings.SillT
                    If Construction = ConstructionType.ScarfMortised Then
                        If TenonSide Then
                            CurrentComponentExteriorEdgeOffset += CSettings.TenonSillO
                        End If
                    End If
            End Select

            Return CurrentComponentExteriorEdgeOffset
        End Function

#End Region

    End Class

#End Region

End Class
