' Works out, for one joint between two composite grille segments, the pair of member sizes at that
' joint and the cut angles on the segment ends that meet there. First it finds the shared point
' and reads the joinery angle from the first segment. Then it uses the two segments' orientations
' and that angle to pick a construction setting from CSettings, and derives both sizes from its O
' and T values. Last it writes cut angles back into the ByRef segments in one of three ways: two
' lines, two arcs, or a line and an arc. The mixed case measures offset points with
' GetConnectionLoc.
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Windows.Forms
Imports ZALDETIA.Graphics.VectorGraphics
Imports System.Drawing.Drawing2D
Imports WeltaRia.Schedules.Sizes

Partial Public Class GP5
    Inherits clsGrillePattern

#Region "When Connection is mixed line/circle or first Open, otherwise Stepped"
    ''' <summary>
    ''' Returns a two-element Single array: index 0 is generally the size on the oCompSeg1 side of
    ''' the joint and index 1 the size on the oCompSeg2 side. Both segments are ByRef because their
    ''' StartCutAngle or EndCutAngle is written at the end. CSettings is only read. oCompSeg1First
    ''' matters only when one segment is a line and the other an arc. It says whether the line must
    ''' be reversed before the offset points are measured.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, _
        ByRef CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        ' Takes one of the construction settings from CSettings, or a fixed Miter, for the
        ' orientation pair being handled. A branch that never assigns it leaves the enum's default
        ' value. The cut-angle code after the size table reads it again.
        Dim ConstructionType As GP5.ConstructionType
        ' Starts as the joinery angle between the two segments and drives every case choice below.
        ' The mixed line/arc branch reuses and overwrites it with the cut angle it computes. When
        ' neither segment is a line it is never assigned, so it stays 0 and every angle test falls
        ' to its lowest branch.
        Dim ConnectionAngle As Double
        Dim SingleFound As Boolean
        ' Two-element array, indexes 0 and 1. A Single array starts at zero, so any orientation
        ' and construction pair that assigns nothing returns 0 for that entry.
        Dim Size(1) As Single
        ' Point on oCompSeg1 where the joint is expected: a line's start, or an arc's point at
        ' StartAngle plus EndAngle.
        Dim ConnectionX As Double
        Dim ConnectionY As Double
        ' Point on oCompSeg2 where the joint is expected: a line's end, or an arc's point at
        ' StartAngle.
        Dim ConnectionX2 As Double
        Dim ConnectionY2 As Double

        '1.  Get line segment that shares point with other segment
        '   And curve point that is on line segment
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Or _
            oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            ' A line segment's joint end is taken as its start point.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                ConnectionX = oCompSeg1.LineSeg.StartX
                ConnectionY = oCompSeg1.LineSeg.StartY
            Else
                ' For an arc, the joint point lies on the circle at StartAngle plus EndAngle.
                ' Example: center (10,0), radius 5, StartAngle 0, EndAngle PI/2 gives angle PI/2,
                ' cos 0 and sin 1, so the point is (10,5).
                ConnectionAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                ConnectionX = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Math.Cos(ConnectionAngle)
                ConnectionY = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Math.Sin(ConnectionAngle)
            End If

            ' The second segment is checked from the other end: a line's end point, or an arc's
            ' point at StartAngle alone.
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                ConnectionX2 = oCompSeg2.LineSeg.EndX
                ConnectionY2 = oCompSeg2.LineSeg.EndY
            Else
                ConnectionAngle = oCompSeg2.RadSeg.StartAngle
                ConnectionX2 = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Math.Cos(ConnectionAngle)
                ConnectionY2 = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Math.Sin(ConnectionAngle)
            End If

            'Decide connection angle: the connection angle between the two segments
            If ConnectionX + 0.03125 > ConnectionX2 And ConnectionX - 0.03125 < ConnectionX2 And ConnectionY + 0.03125 > ConnectionY2 And ConnectionY - 0.03125 < ConnectionY2 Then
                ' The two points match when X and Y each differ by less than 0.03125, a strict
                ' open interval on both sides. Then oCompSeg1's start meets oCompSeg2's end and
                ' the start joinery angle applies. Example: (5,5) against (5.02,4.99) matches, but
                ' (5,5) against (5.04,5) does not, so JoineryEndAngle is used instead.
                ConnectionAngle = oCompSeg1.JoineryStartAngle
            Else
                ' When the computed points do not coincide, the joint is taken to be at
                ' oCompSeg1's end, so its end joinery angle is used.
                ConnectionAngle = oCompSeg1.JoineryEndAngle
            End If

        ElseIf oCompSeg1.Seg.SegmentType <> SegmentTypes.Line AndAlso oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
        End If

        ' If either segment has no orientation, the table below is skipped and both sizes are
        ' SillO. ConstructionType then keeps its default for the cut-angle stage.
        If oCompSeg1.Orientation = GP5.CSOrientation.None Or oCompSeg2.Orientation = CSOrientation.None Then
            Size(0) = CSettings.SillO
            Size(1) = CSettings.SillO
        Else

        ' Two-level lookup: the outer Select is on the first segment's orientation and the inner
        ' one on the second's. Each pair, and often the joinery angle and the segment types, picks
        ' a construction. That construction then decides whether each side gets just its O value
        ' or O plus T.
        Select Case oCompSeg1.Orientation
            '   sill,left side, right side
            Case CSOrientation.Sill
                ' Sill meeting another member. The joinery angle is split three ways around PI/2:
                ' inside the band counts as rectangular, above it as parallel, below it as
                ' pointed.
                Select Case oCompSeg2.Orientation
                    'SillSill
                    Case CSOrientation.Sill
                        'should never get this one

                        'SillSide
                        '   RectSill Orient 1
                    Case CSOrientation.LeftSide, CSOrientation.RightSide
                        ' Rectangular band: the angle must lie strictly between PI/2 - 0.03125 and
                        ' PI/2 + 0.03125, about 1.5396 to 1.6021 radians. Exactly PI/2 (about
                        ' 1.5708) falls inside it.
                        If ConnectionAngle + 0.03125 > Math.PI / 2 And ConnectionAngle - 0.03125 < Math.PI / 2 Then
                            ' In the rectangular sill case the sill side stays at SillO for every
                            ' construction. Only the side member's size changes with the
                            ' construction.
                            ConstructionType = CSettings.RectSill
                            Size(0) = CSettings.SillO
                            Select Case ConstructionType
                                ' LapSideThrough gives the side only its O value. The side is
                                ' chosen by oCompSeg2 being LeftSide or anything else, which is
                                ' treated as right.
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO
                                    Else
                                        Size(1) = CSettings.RightSideO
                                    End If
                                ' Miter and LapSillThrough share one rule here: the side member
                                ' gets O plus T.
                                Case GP5.ConstructionType.Miter, _
                                     GP5.ConstructionType.LapSillThrough
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                Case GP5.ConstructionType.LapHeadThrough
                            End Select

                            'RadParaSill Orient 2
                        ElseIf ConnectionAngle > Math.PI / 2 Then
                            ' Angle above the band, for example 2.0 radians, uses the PolyParaSill
                            ' setting. Each case sets both entries itself.
                            ConstructionType = CSettings.PolyParaSill
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapSideThrough
                                    Size(0) = CSettings.SillO
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO
                                    Else
                                        Size(1) = CSettings.RightSideO
                                    End If
                                Case GP5.ConstructionType.LapSillThrough
                                    Size(0) = CSettings.SillO
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                Case GP5.ConstructionType.Miter
                                    ' Unlike the rectangular case, Miter here also adds SillT to
                                    ' the sill, so both members get O plus T.
                                    Size(0) = CSettings.SillO + CSettings.SillT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                Case GP5.ConstructionType.LapHeadThrough
                            End Select

                            'RadPointSill Orient 3
                        Else
                            ' Angle below the band, for example 1.0 radian, uses PolyPointSill. In
                            ' all three handled constructions the sill gets O plus T. The side
                            ' drops to bare O only for LapSideThrough.
                            ConstructionType = CSettings.PolyPointSill
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapSideThrough
                                    Size(0) = CSettings.SillO + CSettings.SillT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO
                                    Else
                                        Size(1) = CSettings.RightSideO
                                    End If
                                Case GP5.ConstructionType.LapSillThrough
                                    Size(0) = CSettings.SillO + CSettings.SillT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                Case GP5.ConstructionType.Miter
                                    Size(0) = CSettings.SillO + CSettings.SillT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                            End Select
                        End If
                        'SillStepHead
                        '   Stepped
                    Case CSOrientation.LeftStepHead
                    Case CSOrientation.RightStepHead

                        'SillHead
                        '   Open Orient 4
                    Case CSOrientation.Head
                        ' Sill meeting head: two lines use the PolyPointSill setting, and any arc
                        ' uses RadEyeSill. The sill side gets SillO plus SillT in all three
                        ' handled cases. The head side gets HeadT added except for LapHeadThrough.
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                            ConstructionType = CSettings.PolyPointSill
                        Else
                            ConstructionType = CSettings.RadEyeSill
                        End If
                        Select Case ConstructionType
                            Case GP5.ConstructionType.LapHeadThrough
                                Size(0) = CSettings.SillO + CSettings.SillT
                                Size(1) = CSettings.HeadO
                            Case GP5.ConstructionType.LapSillThrough
                                Size(0) = CSettings.SillO + CSettings.SillT
                                Size(1) = CSettings.HeadO + CSettings.HeadT
                            Case GP5.ConstructionType.Miter
                                Size(0) = CSettings.SillO + CSettings.SillT
                                Size(1) = CSettings.HeadO + CSettings.HeadT
                        End Select
                End Select
            ' Side first: this mirrors the sill/side logic with the indexes swapped. Size(0) is
            ' now the side, picked by oCompSeg1 being LeftSide or not, and Size(1) is the sill.
            Case CSOrientation.LeftSide, CSOrientation.RightSide
                Select Case oCompSeg2.Orientation
                    'SidSill
                    '   RectSill Orient 1
                    Case CSOrientation.Sill
                        ' Same rectangular band test as above, about 1.5396 to 1.6021 radians,
                        ' applied to the side-to-sill joint.
                        If ConnectionAngle + 0.03125 > Math.PI / 2 And ConnectionAngle - 0.03125 < Math.PI / 2 Then
                            ConstructionType = CSettings.RectSill
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO
                                    Else
                                        Size(0) = CSettings.RightSideO
                                    End If
                                    ' For LapSideThrough the sill, not the side, gets O plus T in
                                    ' this rectangular side-first case.
                                    Size(1) = CSettings.SillO + CSettings.SillT
                                Case GP5.ConstructionType.LapSillThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    ' LapSillThrough keeps the sill at bare SillO and gives the
                                    ' side O plus T.
                                    Size(1) = CSettings.SillO
                                Case GP5.ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.SillO + CSettings.SillT
                                Case GP5.ConstructionType.LapHeadThrough
                            End Select

                            'RadParaSill Orient 2
                        ElseIf ConnectionAngle > Math.PI / 2 Then
                            ' Parallel sill joint with the side first. The sizes per construction
                            ' match the rectangular side-first case.
                            ConstructionType = CSettings.PolyParaSill
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO
                                    Else
                                        Size(0) = CSettings.RightSideO
                                    End If
                                    Size(1) = CSettings.SillO + CSettings.SillT
                                Case GP5.ConstructionType.LapSillThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.SillO
                                Case GP5.ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.SillO + CSettings.SillT
                                Case GP5.ConstructionType.LapHeadThrough
                            End Select

                            'RadPointSill Orient 3
                        Else
                            ' Pointed sill joint with the side first: the side gets O plus T in
                            ' all three handled constructions. The sill drops to bare SillO only
                            ' for LapSillThrough.
                            ConstructionType = CSettings.PolyPointSill
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.SillO + CSettings.SillT
                                Case GP5.ConstructionType.LapSillThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.SillO
                                Case GP5.ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        End If

                        'SideSide
                        '   Shouldn't have gotten this one
                    Case CSOrientation.LeftSide, CSOrientation.RightSide

                        'SideStepHead
                        '   Stepped Orient 6
                    Case CSOrientation.LeftStepHead
                        ' Side meeting a left stepped head. The ends are compared exactly, with no
                        ' tolerance, and LineSeg is read on both segments. If oCompSeg1's start
                        ' equals oCompSeg2's end, a fixed Miter with bare O sizes is used.
                        ' Otherwise the RectHead setting decides.
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ConstructionType = GP5.ConstructionType.Miter
                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                Size(0) = CSettings.LeftSideO
                            Else
                                Size(0) = CSettings.RightSideO
                            End If
                            Size(1) = CSettings.HeadO
                        Else
                            ' Ends do not coincide exactly: the RectHead setting picks between lap
                            ' and miter sizes. Only Miter adds HeadT to the head.
                            ConstructionType = CSettings.RectHead
                            Select Case ConstructionType
                                ' should be the same as vert sill //big post
                                Case GP5.ConstructionType.LapHeadThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO
                                    Else
                                        Size(0) = CSettings.RightSideO
                                    End If
                                    Size(1) = CSettings.HeadO
                                ' should be raised (also lapthrough side/head)
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO
                                ' should be miter
                                Case GP5.ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        End If
                        'SideStepHead
                        '   Stepped Orient 7
                    Case CSOrientation.RightStepHead
                        ' Right stepped head reverses the left stepped rule. When the ends
                        ' coincide exactly, the RectHead setting decides. When they do not, a
                        ' fixed Miter with bare O sizes is used.
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ConstructionType = CSettings.RectHead
                            Select Case ConstructionType
                                ' so far rect
                                Case GP5.ConstructionType.LapHeadThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                                Case GP5.ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                                Case GP5.ConstructionType.LapSillThrough
                            End Select
                        Else
                            ConstructionType = GP5.ConstructionType.Miter
                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                Size(0) = CSettings.LeftSideO
                            Else
                                Size(0) = CSettings.RightSideO
                            End If
                            Size(1) = CSettings.HeadO
                        End If

                        'SideHead
                    Case CSOrientation.Head
                        ' Side meeting head counts as rectangular only when the angle is in the
                        ' PI/2 band and both segments are lines. A right angle that involves an
                        ' arc falls through to the post or tee branches below.
                        If ConnectionAngle + 0.03125 > Math.PI / 2 And ConnectionAngle - 0.03125 < Math.PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                            'if rect And both linegments
                            ConstructionType = CSettings.RectHead
                            ' Rectangular side/head: LapHeadThrough leaves both sides at bare O.
                            ' LapSideThrough adds HeadT to the head only. Miter adds T to both.
                            Select Case ConstructionType
                                'Orientation 8 plus circles
                                Case GP5.ConstructionType.LapHeadThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO
                                    Else
                                        Size(0) = CSettings.RightSideO
                                    End If
                                    Size(1) = CSettings.HeadO
                                    'Orientation 9
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO
                                    Else
                                        Size(0) = CSettings.RightSideO
                                    End If
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                                Case GP5.ConstructionType.LapSillThrough
                                Case GP5.ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        ElseIf ConnectionAngle > Math.PI / 2 Then 'Post Orientation
                            ' Post orientation, with the angle above the band: any arc selects the
                            ' RadExtEyeSide setting, and two lines select PolyTrapSSide.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                ConstructionType = CSettings.RadExtEyeSide
                            Else
                                ConstructionType = CSettings.PolyTrapSSide
                            End If
                            ' An arc with an angle within 0.03125 of PI, about 3.1103 to 3.1729
                            ' radians, overrides the setting with a fixed Miter. Its sizes come
                            ' from comparing a side size with the head size.
                            If (oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or _
                                oCompSeg2.Seg.SegmentType = SegmentTypes.Radius) And _
                                ConnectionAngle + 0.03125 > Math.PI And _
                                ConnectionAngle - 0.03125 < Math.PI Then
                                Dim SideSize As Single
                                'if rad And 180 connection angle
                                ConstructionType = GP5.ConstructionType.Miter
                                'find out which side is used
                                If oCompSeg1.Orientation = CSOrientation.LeftSide And _
                                    Not CSettings.LeftSideO + CSettings.LeftSideT = 0 Then
                                    SideSize = CSettings.LeftSideO + CSettings.LeftSideT
                                ElseIf oCompSeg1.Orientation = CSOrientation.RightSide And _
                                    Not CSettings.RightSideO + CSettings.RightSideT = 0 Then
                                    SideSize = CSettings.RightSideO + CSettings.RightSideT
                                Else
                                    SideSize = CSettings.SideO + CSettings.SideT
                                End If
                                ' When the head is larger, the sizes are (side, head). Otherwise
                                ' both are the head size. Example: head 3, side 2 gives (2,3).
                                ' Head 2, side 3 gives (2,2).
                                If CSettings.HeadO + CSettings.HeadT > SideSize Then
                                    Size(0) = SideSize
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                                End If
                            Else
                                'Orientation 12, lines Quarter eye
                                Select Case ConstructionType
                                    ' Lines, or arcs not near PI, use the chosen setting. The
                                    ' side-first rules here match the rectangular side/head case.
                                    Case GP5.ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Size(0) = CSettings.LeftSideO
                                        Else
                                            Size(0) = CSettings.RightSideO
                                        End If
                                        Size(1) = CSettings.HeadO
                                    Case GP5.ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Size(0) = CSettings.LeftSideO
                                        Else
                                            Size(0) = CSettings.RightSideO
                                        End If
                                        Size(1) = CSettings.HeadO + CSettings.HeadT
                                    Case GP5.ConstructionType.LapSillThrough
                                    Case GP5.ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Size(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        Else 'T Orientation
                            ' Tee orientation, with the angle below the band: any arc selects
                            ' RadQEyeTSide, and lines select PolyTrapTSide. In the handled
                            ' constructions the side always gets O plus T. The head gets HeadT
                            ' added except for LapHeadThrough.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                ConstructionType = CSettings.RadQEyeTSide
                            Else
                                ConstructionType = CSettings.PolyTrapTSide
                            End If
                            'Orientation 10,11
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapHeadThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO
                                Case GP5.ConstructionType.LapSideThrough
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                                Case GP5.ConstructionType.LapSillThrough
                                Case GP5.ConstructionType.Miter
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                        Size(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(0) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        End If

                        'SidePat
                    Case CSOrientation.OctagonHead

                End Select

            ' Left stepped head first: only a LeftSide partner or a Head partner assigns sizes. In
            ' this branch Size(0) is the head.
            Case CSOrientation.LeftStepHead
                Select Case oCompSeg2.Orientation
                    'StepHeadSill
                    '   Stepped????
                    Case CSOrientation.Sill
                        'StepHeadSide
                    Case CSOrientation.LeftSide
                        ' Exact endpoint match, oCompSeg1 start to oCompSeg2 end, uses the
                        ' RectHead setting. Head and left side then trade which one gets its T
                        ' value by construction.
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ConstructionType = CSettings.RectHead
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapHeadThrough
                                    Size(0) = CSettings.HeadO
                                    Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                Case GP5.ConstructionType.LapSideThrough
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    Size(1) = CSettings.LeftSideO
                                Case GP5.ConstructionType.Miter
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                Case GP5.ConstructionType.LapSillThrough
                            End Select
                        Else
                            ' Ends do not coincide exactly: a fixed Miter with bare HeadO and
                            ' LeftSideO.
                            ConstructionType = GP5.ConstructionType.Miter
                            Size(0) = CSettings.HeadO
                            Size(1) = CSettings.LeftSideO
                        End If
                    Case CSOrientation.RightSide

                        'StepHeadStepHead
                        '   Stepped
                    Case CSOrientation.LeftStepHead
                        '  should be impossible to get here
                    Case CSOrientation.RightStepHead
                        'StepHeadHead
                        '   Stepped
                    Case CSOrientation.Head
                        ' Stepped head meeting head is always a Miter with bare HeadO on both
                        ' sides.
                        ConstructionType = GP5.ConstructionType.Miter
                        Size(0) = CSettings.HeadO
                        Size(1) = CSettings.HeadO
                End Select
            Case CSOrientation.RightStepHead
                Select Case oCompSeg2.Orientation
                    'RightStepHeadSill
                    '   Stepped?????
                    Case CSOrientation.Sill

                        'RightStepHeadSide
                    Case CSOrientation.LeftSide

                    Case CSOrientation.RightSide
                        ' Right stepped head against a right side is the reverse of the left case.
                        ' An exact endpoint match gives a fixed bare Miter, and a mismatch
                        ' consults RectHead.
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            ConstructionType = GP5.ConstructionType.Miter
                            Size(0) = CSettings.HeadO
                            Size(1) = CSettings.RightSideO
                        Else
                            ConstructionType = CSettings.RectHead
                            ' In this RectHead lookup only Miter adds HeadT to the head.
                            ' LapHeadThrough gives the right side O plus T, and LapSideThrough
                            ' leaves it bare.
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapHeadThrough
                                    Size(0) = CSettings.HeadO
                                    Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                Case GP5.ConstructionType.LapSideThrough
                                    Size(0) = CSettings.HeadO
                                    Size(1) = CSettings.RightSideO
                                Case GP5.ConstructionType.Miter
                                    'Orientation 8
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                Case GP5.ConstructionType.LapSillThrough
                            End Select
                        End If

                    Case CSOrientation.LeftStepHead
                        ' Should be impossible to get here
                    Case CSOrientation.RightStepHead
                        ' same thing
                        'RightStepHeadHead
                        '   stepped
                    Case CSOrientation.Head
                        ' Right stepped head meeting head is also a bare HeadO Miter on both
                        ' sides.
                        ConstructionType = GP5.ConstructionType.Miter
                        Size(0) = CSettings.HeadO
                        Size(1) = CSettings.HeadO
                End Select
                'OctagonHead
                '   RadialClip  //Special standard
            Case CSOrientation.OctagonHead
                ' Octagon head first is always a Miter with HeadO plus HeadT on both sides,
                ' whatever the second segment's orientation.
                ConstructionType = GP5.ConstructionType.Miter
                Size(0) = CSettings.HeadO + CSettings.HeadT
                Size(1) = CSettings.HeadO + CSettings.HeadT
            Case CSOrientation.Head
                Select Case oCompSeg2.Orientation
                    'HeadSill
                    '   RadPointHead Orient 13 plus circles
                    '   Orient 14,15,16
                    '   Quarter eye Orient 17,18,19 plus circles
                    '   PolyPointHead Orient 14,15
                    '   PolyPointHead Orient 16
                    Case CSOrientation.Sill
                        ' The settings are checked in a fixed order. Any arc selects RadEyeSill
                        ' before the angle is looked at. Then the PI/2 band selects RectSill.
                        ' Anything else selects PolyPointSill.
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            ConstructionType = CSettings.RadEyeSill
                        ElseIf ConnectionAngle + 0.03125 > Math.PI / 2 And ConnectionAngle - 0.03125 < Math.PI / 2 Then
                            ConstructionType = CSettings.RectSill
                        Else
                            ConstructionType = CSettings.PolyPointSill
                        End If
                        Select Case ConstructionType
                            ' The head side always gets HeadO plus HeadT. The sill gets SillO plus
                            ' SillT except for LapSillThrough, which leaves it bare.
                            Case GP5.ConstructionType.LapHeadThrough
                                Size(0) = CSettings.HeadO + CSettings.HeadT
                                Size(1) = CSettings.SillO + CSettings.SillT
                            Case GP5.ConstructionType.LapSideThrough
                                Size(0) = CSettings.HeadO + CSettings.HeadT
                                Size(1) = CSettings.SillO + CSettings.SillT
                            Case GP5.ConstructionType.LapSillThrough
                                Size(0) = CSettings.HeadO + CSettings.HeadT
                                Size(1) = CSettings.SillO
                            Case GP5.ConstructionType.Miter
                                Size(0) = CSettings.HeadO + CSettings.HeadT
                                Size(1) = CSettings.SillO + CSettings.SillT
                        End Select

                        'HeadSide
                        '   RectHead Orient 8
                        '   RadExtEye Post Orient 9
                        '   RadExtEye Tee Orient 10,11
                        '   RadQEye Post Orient 12
                    Case CSOrientation.LeftSide, CSOrientation.RightSide
                        ' Rectangular only when the angle is in the PI/2 band and both are lines.
                        ' Size(1) is the side, picked by oCompSeg2 being LeftSide or not.
                        If ConnectionAngle + 0.03125 > Math.PI / 2 And ConnectionAngle - 0.03125 < Math.PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                            ConstructionType = CSettings.RectHead
                            Select Case ConstructionType
                                ' Rectangular head/side: LapHeadThrough leaves the head bare and
                                ' adds T to the side. LapSideThrough is the reverse, with the side
                                ' bare. Miter adds T to both.
                                Case GP5.ConstructionType.LapHeadThrough
                                    Size(0) = CSettings.HeadO
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                Case GP5.ConstructionType.LapSideThrough
                                    Size(0) = CSettings.HeadO
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO
                                    Else
                                        Size(1) = CSettings.RightSideO
                                    End If
                                Case GP5.ConstructionType.LapSillThrough
                                Case GP5.ConstructionType.Miter
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                            End Select
                        ElseIf (ConnectionAngle > Math.PI / 2) Then 'Post Orientation
                            ' Post orientation with the head first: any arc selects RadExtEyeSide,
                            ' and two lines select PolyTrapSSide.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                ConstructionType = CSettings.RadExtEyeSide
                            Else
                                ConstructionType = CSettings.PolyTrapSSide
                            End If
                            ' Any arc: the head always gets O plus T here, and the side's share
                            ' depends on the construction.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                Select Case ConstructionType
                                    'OrientationS
                                    Case GP5.ConstructionType.LapHeadThrough
                                        Size(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case GP5.ConstructionType.LapSideThrough
                                        Size(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Size(1) = CSettings.LeftSideO
                                        Else
                                            Size(1) = CSettings.RightSideO
                                        End If
                                    Case GP5.ConstructionType.LapSillThrough
                                    Case GP5.ConstructionType.Miter
                                        ' The side size is taken from either segment's
                                        ' orientation. Left is tested first, so a nonzero left sum
                                        ' wins when one segment is LeftSide and the other
                                        ' RightSide. A zero sum falls back to SideO plus SideT.
                                        Dim SideSize As Single
                                        ' formerly just right into post; since return sill or tee 20jan04
                                        'C PPH, only special case:  miter of LS or RS size with head size if greater,
                                        'C else 180 lap of head. 4-22-98.
                                        If (oCompSeg1.Orientation = CSOrientation.LeftSide Or _
                                         oCompSeg2.Orientation = CSOrientation.LeftSide) And _
                                         Not CSettings.LeftSideO + CSettings.LeftSideT = 0 Then
                                            SideSize = CSettings.LeftSideO + CSettings.LeftSideT
                                        ElseIf (oCompSeg1.Orientation = CSOrientation.RightSide Or _
                                                oCompSeg2.Orientation = CSOrientation.RightSide) And _
                                                Not CSettings.RightSideO + CSettings.RightSideT = 0 Then
                                            SideSize = CSettings.RightSideO + CSettings.RightSideT
                                        Else
                                            SideSize = CSettings.SideO + CSettings.SideT
                                        End If

                                        Size(1) = SideSize
                                        Size(0) = CSettings.HeadO + CSettings.HeadT
                                End Select
                                ' good, post done.  Now do Tee
                                ' make sure this is only Q-eye case.  Changed 3/23/98
                                If ConnectionAngle = Math.PI Then
                                    ConstructionType = GP5.ConstructionType.Miter
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                                End If
                            Else ' simple case, good our new method.  If rect do Tee.
                                ' Two lines in post orientation: the head keeps bare HeadO for
                                ' both lap constructions. Miter adds HeadT.
                                Select Case ConstructionType
                                    Case GP5.ConstructionType.LapHeadThrough
                                        Size(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case GP5.ConstructionType.LapSideThrough
                                        Size(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Size(1) = CSettings.LeftSideO
                                        Else
                                            Size(1) = CSettings.RightSideO
                                        End If
                                    Case GP5.ConstructionType.LapSillThrough
                                    Case GP5.ConstructionType.Miter
                                        Size(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        Else ' Tee above
                            ' Tee orientation with the head first: arc or line picks the setting.
                            ' The head always gets O plus T, and the side is bare only for
                            ' LapSideThrough.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                ConstructionType = CSettings.RadQEyeTSide
                            Else
                                ConstructionType = CSettings.PolyTrapTSide
                            End If
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapHeadThrough
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                                Case GP5.ConstructionType.LapSideThrough
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO
                                    Else
                                        Size(1) = CSettings.RightSideO
                                    End If
                                Case GP5.ConstructionType.LapSillThrough
                                Case GP5.ConstructionType.Miter
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                        Size(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Else
                                        Size(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End If
                            End Select
                        End If
                        'HeadStepHead
                        '   Stepped
                    Case CSOrientation.LeftStepHead
                        'no way this one happens
                        ConstructionType = GP5.ConstructionType.Miter
                        ' Head followed by a stepped head: a fixed Miter. Any arc gives O plus T
                        ' on both sides, and two lines give bare HeadO on both.
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            Size(0) = CSettings.HeadO + CSettings.HeadT
                            Size(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            Size(0) = CSettings.HeadO
                            Size(1) = CSettings.HeadO
                        End If

                    Case CSOrientation.RightStepHead
                        'no way this one happens
                        ConstructionType = GP5.ConstructionType.Miter
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            Size(0) = CSettings.HeadO + CSettings.HeadT
                            Size(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            Size(0) = CSettings.HeadO
                            Size(1) = CSettings.HeadO
                        End If
                    Case CSOrientation.Head
                        ' Head meeting head: both arcs are handled first, then a single arc, then
                        ' lines that include a horizontal one, then other lines.
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And _
                            oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            ' The arcs chain into one circle when one's start angle equals the
                            ' other's StartAngle plus EndAngle, compared exactly. Example: seg2
                            ' from 0 sweeping PI and seg1 starting at PI. Both sides then get head
                            ' O plus T.
                            If oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or _
                                oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then
                                ' it became a full circle
                                'C GETS REALLY UGLY HERE - B/C HAVE PEGHOLES, BUT UNTIL NEXT PASS, DONT HAVE ENOUGH INFO.  FOR NOW, JUST ASSUME RAD/1/2 HEAD. 2-3-98
                                Size(0) = CSettings.HeadO + CSettings.HeadT
                                Size(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                'For PEGHOLES ... just simply call RadGothicHead Orient 2
                                ConstructionType = CSettings.RadGothicHead
                                ' Separate arcs use the RadGothicHead setting. For LapHeadThrough,
                                ' the arc whose center X is greater than the other's takes the
                                ' full O plus T on both sides. Otherwise the second side drops to
                                ' bare HeadO.
                                Select Case ConstructionType
                                    Case GP5.ConstructionType.LapHeadThrough
                                        If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                            ' here we have the peghole
                                            Size(0) = CSettings.HeadO + CSettings.HeadT
                                            Size(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            ' here we have the half on the post
                                            Size(0) = CSettings.HeadO + CSettings.HeadT
                                            Size(1) = CSettings.HeadO
                                        End If
                                    Case GP5.ConstructionType.Miter
                                        Size(0) = CSettings.HeadO + CSettings.HeadT
                                        Size(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If  ' see if circles are one larger circle case
                        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            ' Exactly one arc, since the both-arcs case was handled above: both
                            ' sides get HeadO plus HeadT, and no construction is assigned here.
                            Size(0) = CSettings.HeadO + CSettings.HeadT
                            Size(1) = CSettings.HeadO + CSettings.HeadT
                        ElseIf oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or _
                               oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            'Orientation 1
                            ConstructionType = CSettings.PolyClipHead
                            ' Either line is horizontal (StartY equals EndY exactly): PolyClipHead
                            ' is recorded, and both sizes are head O plus T regardless of its
                            ' value.
                            Size(0) = CSettings.HeadO + CSettings.HeadT
                            Size(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            ' Two sloped lines use PolyPointHead. For LapHeadThrough, the line
                            ' starting further left, by StartX, decides which joinery angle of
                            ' oCompSeg1 is read. An angle of PI/2 or more leaves the head bare on
                            ' the far side.
                            ConstructionType = CSettings.PolyPointHead
                            Select Case ConstructionType
                                Case GP5.ConstructionType.LapHeadThrough
                                    ' oCompSeg1 starts left of oCompSeg2. If its end joinery angle
                                    ' is at least PI/2 the sizes are (O, O+T). Otherwise both are
                                    ' O plus T.
                                    If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                        If oCompSeg1.JoineryEndAngle >= Math.PI / 2 Then
                                            Size(0) = CSettings.HeadO
                                            Size(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            Size(0) = CSettings.HeadO + CSettings.HeadT
                                            'FM8S SPEC
                                            Size(1) = CSettings.HeadO + CSettings.HeadT
                                        End If
                                    Else
                                        ' oCompSeg1 starts at or right of oCompSeg2. If its start
                                        ' joinery angle is at least PI/2 both sizes are bare O.
                                        ' Otherwise (O+T, O).
                                        If oCompSeg1.JoineryStartAngle >= Math.PI / 2 Then
                                            Size(0) = CSettings.HeadO
                                            Size(1) = CSettings.HeadO
                                        Else
                                            Size(0) = CSettings.HeadO + CSettings.HeadT
                                            Size(1) = CSettings.HeadO
                                        End If
                                    End If
                                Case GP5.ConstructionType.LapSideThrough

                                Case GP5.ConstructionType.LapSillThrough

                                Case GP5.ConstructionType.Miter
                                    Size(0) = CSettings.HeadO + CSettings.HeadT
                                    Size(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        End If
                End Select
        End Select
        End If
        ' Cut-angle stage: two lines get paired cuts from the joinery angle, two arcs zero one of
        ' oCompSeg1's cuts, and a line with an arc derives the cut from offset geometry. The line
        ' test uses the same 0.03125 tolerance on oCompSeg1 start against oCompSeg2 end to decide
        ' which ends meet.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            'set special cuts for miter, lap, or butt joint

            If ConstructionType = GP5.ConstructionType.Miter Then
                'If cidStart matches cidEnd then miter = connection angle
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And _
                    oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    ' must be same segment
                    'special cuts then equals 180 - angle between the segments divided by 2.
                    oCompSeg1.StartCutAngle = Math.PI / 2 - (ConnectionAngle / 2)
                    ' A Miter splits the angle: the cut is PI/2 minus half the connection angle.
                    ' Example: a PI/2 joint gives PI/4 on each end, and a PI joint gives 0. The
                    ' same value goes on both meeting ends.
                    oCompSeg2.EndCutAngle = Math.PI / 2 - (ConnectionAngle / 2)
                Else
                    ' Ends did not match within tolerance, so the joint is oCompSeg1's end and
                    ' oCompSeg2's start, and those two fields are set instead.
                    oCompSeg2.StartCutAngle = Math.PI / 2 - (ConnectionAngle / 2)
                    oCompSeg1.EndCutAngle = Math.PI / 2 - (ConnectionAngle / 2)
                End If
            Else
                'if length of connection angle is less than 90 then small end
                '180 gets special cut of 0
                '90 gets special cut of 90
                '180- 90 = 90, 180-180 = 0
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And _
                    oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    ' must be same segment
                    oCompSeg1.StartCutAngle = Math.Abs(ConnectionAngle - Math.PI / 2)
                    ' For any construction other than Miter, both ends get the angle's distance
                    ' from PI/2. Example: a PI/2 joint gives 0, a PI joint gives PI/2, and PI/4
                    ' gives PI/4.
                    oCompSeg2.EndCutAngle = Math.Abs(ConnectionAngle - Math.PI / 2)
                Else
                    ' Same cut as above, placed on oCompSeg2's start and oCompSeg1's end when the
                    ' tolerance match failed.
                    oCompSeg2.StartCutAngle = Math.Abs(ConnectionAngle - Math.PI / 2)
                    oCompSeg1.EndCutAngle = Math.Abs(ConnectionAngle - Math.PI / 2)
                End If
            End If
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And _
               oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            ' Two arcs: the sign of oCompSeg1.StartCutAngle chooses the field. Zero or positive
            ' means the end cut is set to 0. Negative means the start cut itself is set to 0.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = 0
            Else
                oCompSeg1.StartCutAngle = 0
            End If
        Else
            Dim ConSide As Integer
            Dim ConnectionOffset As Double
            ' ConSide is +1 normally and -1 once the line has been reversed. It multiplies every
            ' offset passed to GetConnectionLoc, so the offsets are measured toward the other side
            ' of the reversed line.
            ConSide = 1
            ' The two points whose distance, together with the member's T value, gives the cut
            ' angle.
            Dim ConnectionPointOne As New Point
            Dim ConnectionPointTwo As New Point
            Dim LineSeg As LineSegment
            Dim RadSeg As RadiusSegment
            Dim CompSegI As CompSegment
            Dim CompSegR As CompSegment
            ' if the first one is a line
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                ' The line is the first segment. It is reversed only when the caller says
                ' oCompSeg1 is not first.
                CompSegI = oCompSeg1
                CompSegR = oCompSeg2
                ' in C once also checked break type, but don't need that since don't have half line.
                If oCompSeg1First = False Then
                    ' A new LineSegment with swapped start and end replaces Seg, and LineSeg is
                    ' read back from Seg so both views of the segment agree.
                    CompSegI.Seg = New LineSegment(CompSegI.LineSeg.EndX, CompSegI.LineSeg.EndY, CompSegI.LineSeg.StartX, CompSegI.LineSeg.StartY)
                    CompSegI.LineSeg = CompSegI.Seg
                    ConSide = -1
                End If
            Else
                ' The line is the second segment. Here it is reversed when oCompSeg1First is True,
                ' the opposite of the branch above.
                CompSegI = oCompSeg2
                CompSegR = oCompSeg1
                If oCompSeg1First = True Then
                    CompSegI.Seg = New LineSegment( _
                        CompSegI.LineSeg.EndX, CompSegI.LineSeg.EndY, _
                        CompSegI.LineSeg.StartX, CompSegI.LineSeg.StartY)
                    CompSegI.LineSeg = CompSegI.Seg
                    ConSide = -1
                End If
            End If
            ' The line (possibly reversed) and the arc are kept as locals for the offset
            ' calculations.
            LineSeg = CompSegI.LineSeg
            RadSeg = CompSegR.RadSeg

            ' The line's orientation and the construction decide which O and T values become the
            ' offset along the line (signed by ConSide) and the depth passed to GetConnectionLoc.
            Select Case CompSegI.Orientation
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide
                    Select Case ConstructionType
                        Case GP5.ConstructionType.LapHeadThrough
                            If CompSegI.Orientation = CSOrientation.LeftSide Then
                                ' LapHeadThrough: the two points sit at the side's O and O plus T,
                                ' both at bare HeadO depth. A Head-oriented line falls to the
                                ' generic SideO/SideT branch.
                                ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.LeftSideO, CSettings.HeadO)
                                ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf CompSegI.Orientation = CSOrientation.RightSide Then
                                ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.RightSideO, CSettings.HeadO)
                                ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.SideO, CSettings.HeadO)
                                ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If
                        Case GP5.ConstructionType.LapSideThrough
                            If CompSegI.Orientation = CSOrientation.LeftSide Then
                                ' LapSideThrough uses the same side offsets as LapHeadThrough, but
                                ' at depth HeadO plus HeadT.
                                ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                            ElseIf CompSegI.Orientation = CSOrientation.RightSide Then
                                ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                            Else
                                ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                            End If
                        Case GP5.ConstructionType.LapSillThrough
                        Case GP5.ConstructionType.Miter
                            ' An angle exactly equal to PI skips GetConnectionLoc. The points are
                            ' placed at (0,0) and (T,0), so the offset equals that T and Acos(T/T)
                            ' gives a cut of 0 when T is positive.
                            If ConnectionAngle = Math.PI Then
                                ConnectionPointOne.X = CSng(0)
                                ConnectionPointOne.Y = CSng(0)
                                If CompSegI.Orientation = CSOrientation.LeftSide Then
                                    ConnectionPointTwo.X = CSettings.LeftSideT
                                ElseIf CompSegI.Orientation = CSOrientation.RightSide Then
                                    ConnectionPointTwo.X = CSettings.RightSideT
                                Else
                                    ConnectionPointTwo.X = CSettings.SideT
                                End If
                                ConnectionPointTwo.Y = CSng(0)
                            Else
                                If CompSegI.Orientation = CSOrientation.LeftSide Then
                                    ' Otherwise the Miter points are diagonal: one at (O+T,
                                    ' HeadO+HeadT) and one at (O, HeadO), taken from the side
                                    ' values that match the line's orientation.
                                    ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                                    ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.LeftSideO, CSettings.HeadO)
                                ElseIf CompSegI.Orientation = CSOrientation.RightSide Then
                                    ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                                    ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.RightSideO, CSettings.HeadO)
                                Else
                                    ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                    ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SideO), CSettings.HeadO)
                                End If
                            End If
                    End Select
                Case CSOrientation.RightStepHead, CSOrientation.LeftStepHead
                    ' Stepped heads ignore the construction and use head values for both the
                    ' offset and the depth: O at O, and O plus T at O plus T.
                    ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * CSettings.HeadO, CSettings.HeadO)
                    ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                Case CSOrientation.Sill
                    ' Sill lines: LapHeadThrough measures at bare HeadO depth, LapSillThrough at
                    ' HeadO plus HeadT. Miter again uses the diagonal pair. LapSideThrough leaves
                    ' both points as new, unset Points.
                    Select Case ConstructionType
                        Case GP5.ConstructionType.LapHeadThrough
                            ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SillO), CSettings.HeadO)
                            ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case GP5.ConstructionType.LapSideThrough
                        Case GP5.ConstructionType.LapSillThrough
                            ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SillO), CSettings.HeadO + CSettings.HeadT)
                            ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case GP5.ConstructionType.Miter
                            ConnectionPointOne = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                            ConnectionPointTwo = GetConnectionLoc(CompSegI, CompSegR, ConSide * (CSettings.SillO), CSettings.HeadO)
                    End Select
            End Select

            ' Straight-line distance between the two points. Example: (0,0) and (3,4) give an
            ' offset of 5.
            ConnectionOffset = Math.Sqrt((ConnectionPointOne.X - ConnectionPointTwo.X) ^ 2 + (ConnectionPointOne.Y - ConnectionPointTwo.Y) ^ 2)
            ' The positive check keeps a zero offset out of the division. The cut is the arccosine
            ' of the line member's T over the offset. Example: T 2.5 and offset 5 give Acos(0.5),
            ' about 1.047. A T larger than the offset makes Math.Acos return NaN.
            If ConnectionOffset > 0 Then
                Select Case CompSegI.Orientation
                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                        ConnectionAngle = Math.Acos(CSettings.HeadT / ConnectionOffset)
                    Case CSOrientation.LeftSide
                        ConnectionAngle = Math.Acos(CSettings.LeftSideT / ConnectionOffset)
                    Case CSOrientation.RightSide
                        ConnectionAngle = Math.Acos(CSettings.RightSideT / ConnectionOffset)
                    Case CSOrientation.Sill
                        ConnectionAngle = Math.Acos(CSettings.SillT / ConnectionOffset)
                End Select
            Else
                ' Coincident points, or points left unset by an unhandled construction, give a cut
                ' angle of 0.
                ConnectionAngle = 0
            End If
            ' The cut is written to oCompSeg1 whether or not it is the line. A StartCutAngle of
            ' zero or more sends the value to EndCutAngle. A negative one is replaced.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = ConnectionAngle
            Else
                oCompSeg1.StartCutAngle = ConnectionAngle
            End If
        End If

        ' Size keeps whatever the orientation table assigned. Entries never assigned are still 0.
        Return Size
    End Function

#End Region
End Class
