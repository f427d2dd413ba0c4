' Picks a pair of Single values from a CompSettings object for the joint between two grille
' component segments, and writes cut angles back onto those segments. It works in two phases that
' share the local JoineryAngle and ConstrT. First, when at least one segment is a line, it finds
' the joint angle. A nested Select on the two orientations then chooses a construction type from
' the settings and fills the two-element result. Second, it uses the segment types, ConstrT and
' JoineryAngle to set start or end cut angles. For a line meeting an arc, it derives a fresh angle
' from two points returned by GetConnectionLoc.
Option Explicit On


Imports System.Math
Imports WeltaRia.Interfaces
Imports WeltaRia.Windows
Imports WeltaRia.RenderControl
Imports WeltaRiaServices.EntityClasses
Imports WeltaRiaServices


Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Private Functions for second and third generation geometry"
    ''' <summary>
    ''' Both segments are passed ByRef because the method assigns StartCutAngle and EndCutAngle on
    ''' them. Element 0 of the result takes values from oCompSeg1's orientation and element 1 from
    ''' oCompSeg2's in most mixed-orientation branches. A few branches put head values into both
    ''' elements. oCompSeg1First is read only when one segment is a line and the other an arc. There
    ''' it decides whether the line is reversed before the connection points are computed.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByRef CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        ' The array has indices 0 and 1, and both start at 0. Any path that assigns nothing
        ' returns {0, 0}. Such paths include an Exit Select, an empty Case, or a construction type
        ' that no Case matches.
        Dim fSettings(1) As Single
        ' The value chosen here is read again in the cut-angle phase, in the Miter test for two
        ' lines and the Select blocks for a line meeting an arc. A branch that never assigns it
        ' leaves the enum's default value in place, and that value still steers the cut-angle
        ' code.
        Dim ConstrT As ConstructionType
        ' JoineryAngle is in radians and is only assigned inside the block below when at least one
        ' segment is a line. With two arcs it stays at the Double default of 0. Every later test
        ' against PI/2 or PI then fails, and the branches fall through to their last Else.
        Dim JoineryAngle As Double, segXEnd, segYEnd As Double
        ' Phase one: take a point at oCompSeg1's start and a point at oCompSeg2's end, whether
        ' each is a line or an arc. These points only decide which of oCompSeg1's two stored
        ' joinery angles applies.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Or oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            Dim segXStart, segYStart As Double
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                segXStart = oCompSeg1.LineSeg.StartX
                segYStart = oCompSeg1.LineSeg.StartY
            Else
                ' For an arc the point is taken at angle StartAngle + EndAngle on its circle. For
                ' example, center (0,0), radius 10, StartAngle 0 and EndAngle PI/2 give an angle
                ' of PI/2. The point is then about (0,10), since Cos(PI/2) comes back as a tiny
                ' non-zero value rather than exactly 0.
                JoineryAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                segXStart = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Cos(JoineryAngle)
                segYStart = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Sin(JoineryAngle)
            End If
            ' The end point of oCompSeg2 is its EndX/EndY for a line. For an arc it is the point
            ' at StartAngle alone, with no EndAngle added, unlike the oCompSeg1 case above.
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                segXEnd = oCompSeg2.LineSeg.EndX
                segYEnd = oCompSeg2.LineSeg.EndY
            Else
                JoineryAngle = oCompSeg2.RadSeg.StartAngle
                segXEnd = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Cos(JoineryAngle)
                segYEnd = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Sin(JoineryAngle)
            End If
            ' This is a box test with an exclusive tolerance of 1/32 on each axis. A start of
            ' (5,5) and an end of (5.02,4.99) count as meeting, so oCompSeg1.JoineryStartAngle is
            ' used. An end of (5.04,5) misses, so JoineryEndAngle is used. Both angles come from
            ' oCompSeg1, never from oCompSeg2.
            If segXStart + 0.03125 > segXEnd And segXStart - 0.03125 < segXEnd And segYStart + 0.03125 > segYEnd And segYStart - 0.03125 < segYEnd Then
                JoineryAngle = oCompSeg1.JoineryStartAngle
            Else
                JoineryAngle = oCompSeg1.JoineryEndAngle
            End If
        End If
        ' If either segment has no orientation, both elements become SillO and the orientation
        ' dispatch is skipped. The cut-angle phase below still runs, using whatever ConstrT holds.
        If oCompSeg1.Orientation = CSOrientation.None Or oCompSeg2.Orientation = CSOrientation.None Then
            fSettings(0) = CSettings.SillO
            fSettings(1) = CSettings.SillO
        Else
            ' The outer Select dispatches on oCompSeg1's orientation and each inner Select on
            ' oCompSeg2's. OctagonHead ignores oCompSeg2 entirely. Case Else and any orientation
            ' pair not listed leave both elements at 0.
            Select Case oCompSeg1.Orientation
                Case CSOrientation.Head
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Head
                            ' For two head arcs, a match means one arc's end angle (StartAngle +
                            ' EndAngle) exactly equals the other's StartAngle, with no tolerance.
                            ' That case gives both elements HeadO + HeadT without consulting a
                            ' construction setting.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                If oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then
                                    fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Arcs that do not chain end to start use the RadGothicHead
                                    ' construction. With LapHeadThrough, oCompSeg2 gets HeadO +
                                    ' HeadT only when oCompSeg1's center is strictly to its right.
                                    ' Otherwise element 1 drops to HeadO. Any construction other
                                    ' than LapHeadThrough or Miter leaves zeros.
                                    ConstrT = CSettings.RadGothicHead
                                    Select Case ConstrT
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                                fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                                fSettings(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.Miter
                                            fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                fSettings(1) = CSettings.HeadO + CSettings.HeadT
                            ElseIf oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ConstrT = CSettings.PolyClipHead
                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                fSettings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                ' For two sloped head lines, PolyPointHead with LapHeadThrough
                                ' splits on which line starts further left, then on oCompSeg1's
                                ' joinery angle at that side. For example, oCompSeg1.StartX = 0
                                ' and oCompSeg2.StartX = 4 with JoineryEndAngle = 2.0 (at least
                                ' PI/2, about 1.5708) gives (HeadO, HeadO + HeadT).
                                ConstrT = CSettings.PolyPointHead
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                            If oCompSeg1.JoineryEndAngle >= PI / 2 Then
                                                fSettings(0) = CSettings.HeadO
                                                fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                                fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                            End If
                                        Else
                                            If oCompSeg1.JoineryStartAngle >= PI / 2 Then
                                                fSettings(0) = CSettings.HeadO
                                                fSettings(1) = CSettings.HeadO
                                            Else
                                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                                fSettings(1) = CSettings.HeadO
                                            End If
                                        End If
                                    ' LapSideThrough and LapSillThrough have no body here. A
                                    ' pointed line head using either one returns {0, 0}, while
                                    ' ConstrT keeps that value for the cut-angle phase.
                                    Case ConstructionType.LapSideThrough
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        ' A head followed by a side is split into three bands by JoineryAngle.
                        ' Within 1/32 of PI/2 with two lines, it uses RectHead. Above PI/2, it
                        ' uses RadExtEyeSide or PolyTrapSSide. Otherwise it uses RadQEyeTSide or
                        ' PolyTrapTSide. For example, 1.58 falls in the first band, 1.61 in the
                        ' second and 1.2 in the third. An arc near PI/2 skips the first band
                        ' because that band requires two lines.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            'With support for Eye tops bent in two places we need to test for them in the tests below
                            ' since they currently ( 12/13/95 ) do not get joint angle set properly
                            If JoineryAngle + 0.03125 > PI / 2 And JoineryAngle - 0.03125 < PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ' In every RectHead case, element 0 holds a head value and element
                                ' 1 holds the value for whichever side, left or right, oCompSeg2
                                ' is. LapSideThrough uses the O values alone, while LapHeadThrough
                                ' and Miter add T on the side element.
                                ConstrT = CSettings.RectHead
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        fSettings(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        fSettings(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO
                                        Else
                                            fSettings(1) = CSettings.RightSideO
                                        End If
                                    ' LapSillThrough has no body in this and the parallel Select
                                    ' blocks below, so that construction yields {0, 0} for these
                                    ' joints.
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            ElseIf JoineryAngle > PI / 2 Then
                                ' The construction setting for an obtuse joint depends on whether
                                ' either segment is an arc. The same test is repeated on the next
                                ' line so that the arc path can apply its near-straight override
                                ' after its own Select.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    ConstrT = CSettings.RadExtEyeSide
                                Else
                                    ConstrT = CSettings.PolyTrapSSide
                                End If
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    Select Case ConstrT
                                        Case ConstructionType.LapHeadThrough
                                            ' On the arc path both lap constructions give the head
                                            ' element HeadO + HeadT. On the two-line path further
                                            ' down, LapHeadThrough and LapSideThrough give only
                                            ' HeadO there.
                                            fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                fSettings(1) = CSettings.LeftSideO
                                            Else
                                                fSettings(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            ' fLeft prefers the left-side sum when a segment is
                                            ' LeftSide and that sum is non-zero, then the
                                            ' right-side sum under the same rule, and finally the
                                            ' plain SideO + SideT. oCompSeg1 is Head here, so only
                                            ' oCompSeg2's orientation counts. For example,
                                            ' LeftSide with LeftSideO + LeftSideT = 0 falls
                                            ' through to SideO + SideT.
                                            Dim fLeft As Single
                                            If (oCompSeg1.Orientation = CSOrientation.LeftSide Or oCompSeg2.Orientation = CSOrientation.LeftSide) And CSettings.LeftSideO + CSettings.LeftSideT <> 0 Then
                                                fLeft = CSettings.LeftSideO + CSettings.LeftSideT
                                            ElseIf (oCompSeg1.Orientation = CSOrientation.RightSide Or oCompSeg2.Orientation = CSOrientation.RightSide) And CSettings.RightSideO + CSettings.RightSideT <> 0 Then
                                                fLeft = CSettings.RightSideO + CSettings.RightSideT
                                            Else
                                                fLeft = CSettings.SideO + CSettings.SideT
                                            End If
                                            fSettings(1) = fLeft
                                            fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                    ' A joint within 0.03125 of PI overrides the construction
                                    ' picked above with a miter on the full head value at both
                                    ' ends.
                                    If JoineryAngle + 0.03125 > PI And JoineryAngle - 0.03125 < PI Then
                                        ConstrT = ConstructionType.Miter
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    ' This branch handles two lines meeting at an obtuse joint
                                    ' with PolyTrapSSide. It has no near-PI override, so the
                                    ' chosen construction always determines the pair.
                                    Select Case ConstrT
                                        Case ConstructionType.LapHeadThrough
                                            fSettings(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            fSettings(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                fSettings(1) = CSettings.LeftSideO
                                            Else
                                                fSettings(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                End If
                            Else
                                ' For an acute joint, or any joint with two arcs since their
                                ' JoineryAngle stays 0, the construction is RadQEyeTSide or
                                ' PolyTrapTSide. Both lap cases give the head element HeadO +
                                ' HeadT here.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    ConstrT = CSettings.RadQEyeTSide
                                Else
                                    ConstrT = CSettings.PolyTrapTSide
                                End If
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO
                                        Else
                                            fSettings(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' A step head after a head is forced to Miter. If either segment is an
                        ' arc, both elements get HeadO + HeadT; for two lines, both get only
                        ' HeadO. The right-step case that follows is identical.
                        Case CSOrientation.LeftStepHead
                            ConstrT = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                fSettings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                fSettings(0) = CSettings.HeadO
                                fSettings(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.RightStepHead
                            ConstrT = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                fSettings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                fSettings(0) = CSettings.HeadO
                                fSettings(1) = CSettings.HeadO
                            End If
                        ' For a head followed by a sill, the construction is chosen in a fixed
                        ' order: any arc uses RadEyeSill, a line joint within 1/32 of PI/2 uses
                        ' RectSill, and anything else uses PolyPointSill. For all four
                        ' constructions, element 0 is HeadO + HeadT. Only LapSillThrough reduces
                        ' element 1 to SillO.
                        Case CSOrientation.Sill
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                ConstrT = CSettings.RadEyeSill
                            ElseIf JoineryAngle + 0.03125 > PI / 2 And JoineryAngle - 0.03125 < PI / 2 Then
                                ConstrT = CSettings.RectSill
                            Else
                                ConstrT = CSettings.PolyPointSill
                            End If
                            Select Case ConstrT
                                Case ConstructionType.LapHeadThrough
                                    fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    fSettings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSideThrough
                                    fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    fSettings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    fSettings(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    fSettings(1) = CSettings.SillO + CSettings.SillT
                            End Select
                    End Select
                ' A side followed by another member mirrors the head-then-side logic with the
                ' element order swapped, so element 0 now carries the side value and element 1 the
                ' head or sill value.
                Case CSOrientation.LeftSide, CSOrientation.RightSide
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Head
                            'With support for Eye tops bent in two places we need to test for them in the tests below
                            ' since they currently ( 12/13/95 ) do not get joint angle set properly
                            If JoineryAngle + 0.03125 > PI / 2 And JoineryAngle - 0.03125 < PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ConstrT = CSettings.RectHead
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO
                                        Else
                                            fSettings(0) = CSettings.RightSideO
                                        End If
                                        fSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO
                                        Else
                                            fSettings(0) = CSettings.RightSideO
                                        End If
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            ElseIf JoineryAngle > PI / 2 Then
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    ConstrT = CSettings.RadExtEyeSide
                                Else
                                    ConstrT = CSettings.PolyTrapSSide
                                End If
                                ' When an arc is involved and the joint is within 1/32 of PI,
                                ' Miter overrides the setting. Here fLeft looks only at
                                ' oCompSeg1's side. The smaller of fLeft and the head sum goes
                                ' into element 0. For example, a head sum of 1.5 and fLeft of 1
                                ' give (1, 1.5), while a head sum of 0.8 gives (0.8, 0.8).
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius) And (JoineryAngle + 0.03125 > PI And JoineryAngle - 0.03125 < PI) Then
                                    ConstrT = ConstructionType.Miter
                                    Dim fLeft As Single
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide And CSettings.LeftSideO + CSettings.LeftSideT <> 0 Then
                                        fLeft = CSettings.LeftSideO + CSettings.LeftSideT
                                    ElseIf oCompSeg1.Orientation = CSOrientation.RightSide And CSettings.RightSideO + CSettings.RightSideT <> 0 Then
                                        fLeft = CSettings.RightSideO + CSettings.RightSideT
                                    Else
                                        fLeft = CSettings.SideO + CSettings.SideT
                                    End If
                                    If CSettings.HeadO + CSettings.HeadT > fLeft Then
                                        fSettings(0) = fLeft
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    ' On the non-override path, an arc joint at an obtuse angle
                                    ' other than near PI, or two lines, uses the chosen setting as
                                    ' usual.
                                    Select Case ConstrT
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                fSettings(0) = CSettings.LeftSideO
                                            Else
                                                fSettings(0) = CSettings.RightSideO
                                            End If
                                            fSettings(1) = CSettings.HeadO
                                        Case ConstructionType.LapSideThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                fSettings(0) = CSettings.LeftSideO
                                            Else
                                                fSettings(0) = CSettings.RightSideO
                                            End If
                                            fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            Else
                                ' In the acute band, all three constructions give element 0 the
                                ' side's O + T. They differ only on the head element: HeadO for
                                ' LapHeadThrough, HeadO + HeadT for the other two.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    ConstrT = CSettings.RadQEyeTSide
                                Else
                                    ConstrT = CSettings.PolyTrapTSide
                                End If
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        ' Two sides meeting leave both elements at 0. Exit Select leaves only this
                        ' inner Select, so the cut-angle phase still runs.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            Exit Select
                        ' This test compares oCompSeg1's LineSeg start with oCompSeg2's LineSeg
                        ' end using exact equality, with no 1/32 tolerance. A gap of 0.001
                        ' therefore counts as not meeting. Meeting gives a Miter with O values
                        ' only; otherwise RectHead decides.
                        Case CSOrientation.LeftStepHead
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ConstrT = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    fSettings(0) = CSettings.LeftSideO
                                Else
                                    fSettings(0) = CSettings.RightSideO
                                End If
                                fSettings(1) = CSettings.HeadO
                            Else
                                ConstrT = CSettings.RectHead
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO
                                        Else
                                            fSettings(0) = CSettings.RightSideO
                                        End If
                                        fSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        ' This reverses the left-step rule. When the side's start exactly equals
                        ' the step head's end, RectHead applies. Otherwise a Miter with O values
                        ' only is used.
                        Case CSOrientation.RightStepHead
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ConstrT = CSettings.RectHead
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                End Select
                            Else
                                ConstrT = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    fSettings(0) = CSettings.LeftSideO
                                Else
                                    fSettings(0) = CSettings.RightSideO
                                End If
                                fSettings(1) = CSettings.HeadO
                            End If
                        ' A side followed by a sill has three bands: within 1/32 of PI/2 uses
                        ' RectSill, above PI/2 uses PolyParaSill, and otherwise PolyPointSill. In
                        ' the first two bands, LapSideThrough leaves the side at its O value,
                        ' while LapSillThrough leaves the sill at SillO.
                        Case CSOrientation.Sill
                            If JoineryAngle + 0.03125 > PI / 2 And JoineryAngle - 0.03125 < PI / 2 Then
                                ConstrT = CSettings.RectSill
                                Select Case ConstrT
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO
                                        Else
                                            fSettings(0) = CSettings.RightSideO
                                        End If
                                        fSettings(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.SillO + CSettings.SillT
                                    ' LapHeadThrough has no body in any of the three side-to-sill
                                    ' Select blocks, so it returns {0, 0} for these joints.
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            ElseIf JoineryAngle > PI / 2 Then
                                ConstrT = CSettings.PolyParaSill
                                Select Case ConstrT
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO
                                        Else
                                            fSettings(0) = CSettings.RightSideO
                                        End If
                                        fSettings(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            Else
                                ' With PolyPointSill, every listed construction gives the side
                                ' element O + T. LapSillThrough is the only one that gives the
                                ' sill just SillO.
                                ConstrT = CSettings.PolyPointSill
                                Select Case ConstrT
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            fSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        fSettings(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            End If
                    End Select
                Case CSOrientation.Sill
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Head
                            ' For a sill followed by a head, two lines use PolyPointSill and any
                            ' arc uses RadEyeSill. LapSideThrough is not listed, so it returns {0,
                            ' 0}. The sill element is SillO + SillT in every listed case.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ConstrT = CSettings.PolyPointSill
                            Else
                                ConstrT = CSettings.RadEyeSill
                            End If
                            Select Case ConstrT
                                Case ConstructionType.LapHeadThrough
                                    fSettings(0) = CSettings.SillO + CSettings.SillT
                                    fSettings(1) = CSettings.HeadO
                                Case ConstructionType.LapSillThrough
                                    fSettings(0) = CSettings.SillO + CSettings.SillT
                                    fSettings(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    fSettings(0) = CSettings.SillO + CSettings.SillT
                                    fSettings(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            ' Element 0 is set to SillO before the Select, so a RectSill
                            ' construction with no matching body, such as LapHeadThrough, still
                            ' returns SillO in element 0 and 0 in element 1.
                            If JoineryAngle + 0.03125 > PI / 2 And JoineryAngle - 0.03125 < PI / 2 Then
                                ConstrT = CSettings.RectSill
                                fSettings(0) = CSettings.SillO
                                Select Case ConstrT
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO
                                        Else
                                            fSettings(1) = CSettings.RightSideO
                                        End If
                                    ' Miter and LapSillThrough share a body here: the side gets
                                    ' its O + T and the sill keeps the SillO set just above.
                                    Case ConstructionType.Miter, ConstructionType.LapSillThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            ElseIf JoineryAngle > PI / 2 Then
                                ConstrT = CSettings.PolyParaSill
                                Select Case ConstrT
                                    Case ConstructionType.LapSideThrough
                                        fSettings(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO
                                        Else
                                            fSettings(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        fSettings(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    ' Only Miter raises the sill element to SillO + SillT in this
                                    ' obtuse band. The two lap cases keep SillO.
                                    Case ConstructionType.Miter
                                        fSettings(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            Else
                                ' In the acute band, the sill element is SillO + SillT for every
                                ' listed construction. Only the side element varies, between O
                                ' alone and O + T.
                                ConstrT = CSettings.PolyPointSill
                                Select Case ConstrT
                                    Case ConstructionType.LapSideThrough
                                        fSettings(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO
                                        Else
                                            fSettings(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        fSettings(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        fSettings(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' A sill followed by a sill or a step head produces no values and returns
                        ' {0, 0}.
                        Case CSOrientation.Sill
                            Exit Select
                        Case CSOrientation.LeftStepHead
                            Exit Select
                        Case CSOrientation.RightStepHead
                            Exit Select
                    End Select
                ' After a left step head, only a left side or a head produces values. A sill,
                ' right side or another step head leaves zeros.
                Case CSOrientation.LeftStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            Exit Select
                        Case CSOrientation.LeftSide
                            ' This is an exact endpoint test, as in the side-then-step cases. If
                            ' oCompSeg1's start exactly equals oCompSeg2's end, RectHead decides.
                            ' Otherwise a Miter with HeadO and LeftSideO is used.
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ConstrT = CSettings.RectHead
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        fSettings(0) = CSettings.HeadO
                                        fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        fSettings(1) = CSettings.LeftSideO
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        fSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                End Select
                            Else
                                ConstrT = ConstructionType.Miter
                                fSettings(0) = CSettings.HeadO
                                fSettings(1) = CSettings.LeftSideO
                            End If
                        Case CSOrientation.RightSide
                            Exit Select
                        Case CSOrientation.LeftStepHead
                            Exit Select
                        Case CSOrientation.RightStepHead
                            Exit Select
                        ' A head following a step head is always a Miter with HeadO on both
                        ' elements, with no T added.
                        Case CSOrientation.Head
                            ConstrT = ConstructionType.Miter
                            fSettings(0) = CSettings.HeadO
                            fSettings(1) = CSettings.HeadO
                    End Select
                ' The right step head mirrors the left. It acts only on a right side or a head,
                ' but here an exact meeting of the endpoints gives the O-only Miter and a miss
                ' goes to RectHead. LapSillThrough has no Case, so it returns {0, 0}.
                Case CSOrientation.RightStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            Exit Select
                        Case CSOrientation.LeftSide
                            Exit Select
                        Case CSOrientation.RightSide
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ConstrT = ConstructionType.Miter
                                fSettings(0) = CSettings.HeadO
                                fSettings(1) = CSettings.RightSideO
                            Else
                                ConstrT = CSettings.RectHead
                                Select Case ConstrT
                                    Case ConstructionType.LapHeadThrough
                                        fSettings(0) = CSettings.HeadO
                                        fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSideThrough
                                        fSettings(0) = CSettings.HeadO
                                        fSettings(1) = CSettings.RightSideO
                                    Case ConstructionType.Miter
                                        fSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        fSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                End Select
                            End If
                        Case CSOrientation.LeftStepHead
                            Exit Select
                        Case CSOrientation.RightStepHead
                            Exit Select
                        Case CSOrientation.Head
                            ConstrT = ConstructionType.Miter
                            fSettings(0) = CSettings.HeadO
                            fSettings(1) = CSettings.HeadO
                    End Select
                ' An octagon head does not look at oCompSeg2 at all. It is a Miter with HeadO +
                ' HeadT on both elements.
                Case CSOrientation.OctagonHead
                    ConstrT = ConstructionType.Miter
                    fSettings(0) = CSettings.HeadO + CSettings.HeadT
                    fSettings(1) = CSettings.HeadO + CSettings.HeadT
                Case Else
            End Select
        End If
        ' Phase two: set cut angles. For two lines, the same 1/32 box test used in phase one picks
        ' which ends form the joint: oCompSeg1's start with oCompSeg2's end, or oCompSeg2's start
        ' with oCompSeg1's end. Both ends get the same angle.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            If ConstrT = ConstructionType.Miter Then
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    ' A miter splits the joint evenly: PI/2 - JoineryAngle/2. A right-angle joint
                    ' (PI/2) gives PI/4, and a joint of 2PI/3 gives PI/6.
                    oCompSeg1.StartCutAngle = (PI / 2 - JoineryAngle / 2)
                    oCompSeg2.EndCutAngle = PI / 2 - JoineryAngle / 2
                Else
                    oCompSeg2.StartCutAngle = PI / 2 - JoineryAngle / 2
                    oCompSeg1.EndCutAngle = PI / 2 - (JoineryAngle / 2)
                End If
            Else
                ' A non-miter cut uses the joint's distance from square, Abs(JoineryAngle - PI/2).
                ' A right-angle joint gives 0, and both 2PI/3 and PI/3 give PI/6.
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = Abs(JoineryAngle - PI / 2)
                    oCompSeg2.EndCutAngle = Abs(JoineryAngle - PI / 2)
                Else
                    oCompSeg2.StartCutAngle = Abs(JoineryAngle - PI / 2)
                    oCompSeg1.EndCutAngle = Abs(JoineryAngle - PI / 2)
                End If
            End If
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            ' Two arcs get no computed angle. Only oCompSeg1 changes: a non-negative StartCutAngle
            ' causes EndCutAngle to be cleared to 0, and a negative one is itself replaced by 0.
            ' oCompSeg2 keeps its cut angles.
            If oCompSeg1.StartCutAngle >= 0.0 Then
                oCompSeg1.EndCutAngle = 0.0
            Else
                oCompSeg1.StartCutAngle = 0.0
            End If
        Else 'one of each
            Dim fDist As Double
            ' iCorrect becomes -1 when the line is reversed. It negates only the first offset
            ' passed to GetConnectionLoc, so that offset is measured from the other side of the
            ' reversed line.
            Dim iCorrect As Integer = 1
            Dim oLine As LineSegment
            Dim oRad As RadiusSegment
            Dim oCompSegm As CompSegment
            Dim oCompSegr As CompSegment
            Dim LocL, LocR As New Point
            ' oCompSegm holds the line and oCompSegr the arc. The line is reversed when the flag
            ' disagrees with its position: the line is oCompSeg1 and oCompSeg1First is False, or
            ' the line is oCompSeg2 and oCompSeg1First is True.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                oCompSegm = oCompSeg1
                oCompSegr = oCompSeg2
                If oCompSeg1First = False Then
                    ' The new LineSegment is built from the old end coordinates followed by the
                    ' old start coordinates. LineSeg is then re-pointed to the new Seg, so the
                    ' later reads through either member see the same segment.
                    oCompSegm.Seg = New LineSegment(oCompSegm.LineSeg.EndX, oCompSegm.LineSeg.EndY, oCompSegm.LineSeg.StartX, oCompSegm.LineSeg.StartY)
                    oCompSegm.LineSeg = CType(oCompSegm.Seg, LineSegment)
                    iCorrect = -1
                End If
            Else
                oCompSegr = oCompSeg1
                oCompSegm = oCompSeg2
                If oCompSeg1First = True Then
                    oCompSegm.Seg = New LineSegment(oCompSegm.LineSeg.EndX, oCompSegm.LineSeg.EndY, oCompSegm.LineSeg.StartX, oCompSegm.LineSeg.StartY)
                    oCompSegm.LineSeg = CType(oCompSegm.Seg, LineSegment)
                    iCorrect = -1
                End If
            End If
            oLine = oCompSegm.LineSeg
            oRad = oCompSegr.RadSeg
            ' Two connection points, LocL and LocR, are taken at an inner and an outer offset.
            ' Their distance, compared with the member's T value, yields the cut angle. The
            ' offsets depend on the line's orientation and on ConstrT from phase one.
            Select Case oCompSegm.Orientation
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide
                    Select Case ConstrT
                        Case ConstructionType.LapHeadThrough
                            If oCompSegm.Orientation = CSOrientation.LeftSide Then
                                ' For lap constructions, LocL uses the side's O value and LocR its
                                ' O + T, with the same head offset for both. A head-oriented line
                                ' uses the plain SideO and SideT here. The head offset is HeadO
                                ' for LapHeadThrough and HeadO + HeadT for LapSideThrough.
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.LeftSideO, CSettings.HeadO)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf oCompSegm.Orientation = CSOrientation.RightSide Then
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.RightSideO, CSettings.HeadO)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.SideO, CSettings.HeadO)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If
                        Case ConstructionType.LapSideThrough
                            If oCompSegm.Orientation = CSOrientation.LeftSide Then
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                            ElseIf oCompSegm.Orientation = CSOrientation.RightSide Then
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                            Else
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                            End If
                        Case ConstructionType.LapSillThrough
                        Case ConstructionType.Miter
                            ' An exact match of PI bypasses GetConnectionLoc and places the points
                            ' at (0,0) and (T,0). fDist then equals the T value used below, and
                            ' Acos(1) gives a cut angle of 0. For example, a HeadT of 1 gives
                            ' fDist 1 and an angle of 0.
                            If JoineryAngle = PI Then
                                LocL.X = 0
                                LocL.Y = 0
                                If oCompSegm.Orientation = CSOrientation.LeftSide Then
                                    LocR.X = CSettings.LeftSideT
                                ElseIf oCompSegm.Orientation = CSOrientation.RightSide Then
                                    LocR.X = CSettings.RightSideT
                                Else
                                    LocR.X = CSettings.HeadT
                                End If
                                LocR.Y = 0
                            ElseIf oCompSegm.Orientation = CSOrientation.LeftSide Then
                                ' A miter pairs the points across the corner: LocL uses the side's
                                ' O + T with HeadO + HeadT, and LocR uses the side's O with HeadO.
                                ' Their distance is therefore the diagonal through the joint.
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.LeftSideO, CSettings.HeadO)
                            ElseIf oCompSegm.Orientation = CSOrientation.RightSide Then
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.RightSideO, CSettings.HeadO)
                            Else
                                LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.SideO, CSettings.HeadO)
                            End If
                    End Select
                Case CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    ' Step heads use head values for both offsets and ignore ConstrT, with HeadO
                    ' for the inner point and HeadO + HeadT for the outer point.
                    LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.HeadO, CSettings.HeadO)
                    LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                Case CSOrientation.Sill
                    ' For a sill line, LapSideThrough has no body, so LocL and LocR keep their
                    ' initial New Point values. Miter again pairs the points across the corner.
                    Select Case ConstrT
                        Case ConstructionType.LapHeadThrough
                            LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.SillO, CSettings.HeadO)
                            LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                        Case ConstructionType.LapSillThrough
                            LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.SillO, CSettings.HeadO + CSettings.HeadT)
                            LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            LocL = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                            LocR = GetConnectionLoc(oCompSegm, oCompSegr, iCorrect * CSettings.SillO, CSettings.HeadO)
                    End Select
            End Select
            ' fDist is the straight-line distance between the two points. For example, LocL (0,0)
            ' and LocR (1.2,1.6) give 2. With a HeadT of 1, Acos(0.5) below yields PI/3, about
            ' 1.047.
            fDist = Sqrt((LocL.X - LocR.X) ^ 2 + (LocL.Y - LocR.Y) ^ 2)
            If fDist > 0 Then
                ' Each orientation divides its own T value by fDist. If that T exceeds fDist, the
                ' ratio is above 1 and Math.Acos returns NaN. Orientations not listed, such as
                ' OctagonHead, keep the phase-one JoineryAngle.
                Select Case oCompSegm.Orientation
                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                        JoineryAngle = Acos(CSettings.HeadT / fDist)
                    Case CSOrientation.LeftSide
                        JoineryAngle = Acos(CSettings.LeftSideT / fDist)
                    Case CSOrientation.RightSide
                        JoineryAngle = Acos(CSettings.RightSideT / fDist)
                    Case CSOrientation.Sill
                        JoineryAngle = Acos(CSettings.SillT / fDist)
                End Select
            Else
                ' When the two points coincide, the angle is set to 0 directly. This avoids
                ' dividing by zero inside Acos.
                JoineryAngle = 0
            End If
            ' The derived angle is written only to oCompSeg1. It goes to EndCutAngle when
            ' StartCutAngle is non-negative, and otherwise replaces StartCutAngle. oCompSeg2's cut
            ' angles stay unchanged on this path.
            If oCompSeg1.StartCutAngle >= 0.0 Then
                oCompSeg1.EndCutAngle = JoineryAngle
            Else
                oCompSeg1.StartCutAngle = JoineryAngle
            End If
        End If
        ' The returned array is the one filled in phase one. Phase two changes only the segments'
        ' cut angles.
        Return fSettings
    End Function

#End Region

End Class
