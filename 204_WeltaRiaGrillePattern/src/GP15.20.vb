' Works out, for two construction member segments that meet at a joint, how far each one is set
' back at that joint, and writes the cut angles onto their ends. GetSettings first finds
' oCompSeg1's joinery angle at the shared point. It then branches on the orientation of oCompSeg1
' and of oCompSeg2 (sill, left or right side, head, step heads, octagon head), and on the
' construction type that CompSettings holds for the corner shape. For each segment it picks either
' that member's O setting or O plus T. A second stage uses the same angle and construction type to
' set StartCutAngle and EndCutAngle. It has separate rules for two lines, two arcs, or a line
' meeting an arc; the last case calls GetConnectionLoc to measure the joint.
Option Explicit On
Imports ZALDETIA.ActiveFrame.GrillePattern
Imports ZALDETIA.BldgComp
Imports WeltaRia

Partial Public Class GP15
    Inherits clsGrillePattern

#Region " GetSettings Procedure "
    'This procedure finds the distances at which two partner construction member segments are connected.
    'The arguments are the partner construction member segments to be connected, the construction settings,
    'and a boolean value that signifies that oCompSeg1 is first(TRUE), or oCompSeg2 is first(FALSE).
    'The distances are passed back within the array, and the cut angles of the segments are set.
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByRef CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        ' Holds the construction type read from CSettings for the corner shape found below, or
        ' Miter where a branch forces it. The cut-angle stage after the orientation switch reads
        ' it again, so a branch that never assigns it leaves the type's default value in force
        ' there.
        Dim [CType] As ConstructionType
        ' Shared working angle in radians. It first holds the angle of an arc end point, then
        ' oCompSeg1's joinery angle at this joint. In the line-and-arc stage at the end it is
        ' replaced by an Acos result before being stored as a cut angle. VB names are
        ' case-insensitive, so Ang and ang below are this same variable.
        Dim ang As Double
        ' Two-element result: index 0 belongs to oCompSeg1 and index 1 to oCompSeg2. Each is an O
        ' setting alone or an O setting plus its matching T setting.
        Dim Dist As Single()
        ' End point of oCompSeg2. It is compared with the start point of oCompSeg1 to decide which
        ' end of oCompSeg1 the joint is on.
        Dim CX, CY As Double

        ' ReDim with upper bound 1 gives indices 0 and 1, both starting at 0. Any branch below
        ' that assigns nothing returns this pair of zeros.
        ReDim Dist(1)

        ' The joint position is worked out only when at least one segment is a line. With two arcs
        ' this block is skipped and Ang keeps its default of 0, so every later test of Ang against
        ' PI/2 falls to its last Else branch.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Or oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            Dim SX, SY As Double
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                SX = oCompSeg1.LineSeg.StartX
                SY = oCompSeg1.LineSeg.StartY
            Else
                ' For an arc, the start of oCompSeg1 is taken as the point on its circle at
                ' StartAngle + EndAngle radians. Example: centre (0, 0), radius 2, StartAngle 0
                ' and EndAngle PI/2 give cos and sin of PI/2, so the point (0, 2).
                ang = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                SX = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Math.Cos(ang)
                SY = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Math.Sin(ang)

            End If
            ' For oCompSeg2 the end point is used: a line's EndX and EndY, or the point on an
            ' arc's circle at StartAngle alone. The test below then asks whether oCompSeg2 ends
            ' where oCompSeg1 starts.
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                CX = oCompSeg2.LineSeg.EndX
                CY = oCompSeg2.LineSeg.EndY
            Else
                ang = oCompSeg2.RadSeg.StartAngle
                CX = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Math.Cos(ang)
                CY = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Math.Sin(ang)
            End If
            ' Both coordinates must lie strictly within 0.03125 of each other. Example: SX 10 with
            ' CX 10.02 passes, while CX 10.05 fails. A match puts the joint at oCompSeg1's start,
            ' so its JoineryStartAngle is used; otherwise JoineryEndAngle is used. Either one
            ' overwrites the arc angle held in Ang.
            If SX + 0.03125 > CX And SX - 0.03125 < CX And SY + 0.03125 > CY And SY - 0.03125 < CY Then
                Ang = oCompSeg1.JoineryStartAngle
            Else
                Ang = oCompSeg1.JoineryEndAngle
            End If
        End If

        ' If either segment has no orientation, both distances fall back to SillO and the
        ' orientation switch is skipped. The cut angles below are still set.
        If oCompSeg1.Orientation = CSOrientation.None Or oCompSeg2.Orientation = CSOrientation.None Then
            Dist(0) = CSettings.SillO
            Dist(1) = CSettings.SillO
        Else
            ' The outer switch is on oCompSeg1's orientation and the inner one on oCompSeg2's. The
            ' same pair given in the other order therefore reaches a different branch, with the
            ' roles of Dist(0) and Dist(1) swapped. Orientation pairs with no matching case, and
            ' empty cases such as sill to sill, leave Dist at zeros.
            Select Case oCompSeg1.Orientation
                Case CSOrientation.Sill
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill

                        ' Sill followed by a side: Dist(0) is the sill and Dist(1) the side.
                        ' LeftSide or RightSide on oCompSeg2 chooses which side settings apply.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            ' The corner shape is classified by the joinery angle, using the same
                            ' 0.03125 tolerance. Within it of PI/2 (about 1.5708) is a square
                            ' corner read from RectSill; above it is PolyParaSill; below it is
                            ' PolyPointSill. Example: Ang 1.58 is square, 2.0 is PolyParaSill and
                            ' 1.2 is PolyPointSill.
                            If Ang + 0.03125 > Math.PI / 2 And Ang - 0.03125 < Math.PI / 2 Then
                                [CType] = CSettings.RectSill
                                ' In the square case the sill keeps just SillO whatever the type.
                                ' The side gets its O alone when the side runs through, and O plus
                                ' T for Miter or when the sill runs through. A type not listed
                                ' leaves Dist(1) at 0.
                                Dist(0) = CSettings.SillO
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO
                                        Else
                                            Dist(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.Miter, ConstructionType.LapSillThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            ElseIf Ang > Math.PI / 2 Then
                                ' For the wider angle the sill adds SillT only for Miter. The side
                                ' adds its T for Miter or when the sill runs through, and keeps
                                ' only its O when the side itself runs through.
                                [CType] = CSettings.PolyParaSill
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        Dist(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO
                                        Else
                                            Dist(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        Dist(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        Dist(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            Else
                                ' Below PI/2 the sill takes SillO + SillT for each of the three
                                ' listed types. The side still takes only its O when the side runs
                                ' through.
                                [CType] = CSettings.PolyPointSill
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        Dist(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO
                                        Else
                                            Dist(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        Dist(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        Dist(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' Step heads after a sill have no statements, so Dist stays at zeros.
                        Case CSOrientation.LeftStepHead      'unknown action
                        Case CSOrientation.RightStepHead     'unknown action
                        Case CSOrientation.Head
                            ' A head meeting a sill uses PolyPointSill when both are lines and
                            ' RadEyeSill otherwise; Ang is not consulted. The sill takes SillO +
                            ' SillT in each listed type, and the head adds HeadT unless the head
                            ' runs through. A type outside the three listed, such as
                            ' LapSideThrough, leaves zeros.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                [CType] = CSettings.PolyPointSill
                            Else
                                [CType] = CSettings.RadEyeSill
                            End If

                            Select Case [CType]
                                Case ConstructionType.LapHeadThrough
                                    Dist(0) = CSettings.SillO + CSettings.SillT
                                    Dist(1) = CSettings.HeadO
                                Case ConstructionType.LapSillThrough
                                    Dist(0) = CSettings.SillO + CSettings.SillT
                                    Dist(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    Dist(0) = CSettings.SillO + CSettings.SillT
                                    Dist(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                    End Select
                ' Side first: the same three-way angle split as the sill-first case, with Dist(0)
                ' now the side and Dist(1) the sill. The sill's T is added except when the sill
                ' runs through.
                Case CSOrientation.LeftSide, CSOrientation.RightSide
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            If Ang + 0.03125 > Math.PI / 2 And Ang - 0.03125 < Math.PI / 2 Then
                                [CType] = CSettings.RectSill
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO
                                        Else
                                            Dist(0) = CSettings.RightSideO
                                        End If
                                        Dist(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            ElseIf Ang > Math.PI / 2 Then
                                ' PolyParaSill yields the same distances as the square case just
                                ' above.
                                [CType] = CSettings.PolyParaSill
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO
                                        Else
                                            Dist(0) = CSettings.RightSideO
                                        End If
                                        Dist(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            Else
                                ' Under PI/2 the side takes O plus T even when the side runs
                                ' through, unlike the two angle bands above.
                                [CType] = CSettings.PolyPointSill
                                Select Case [CType]
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            End If
                        ' A side meeting a side has no statements and returns zeros.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide

                        Case CSOrientation.LeftStepHead
                            ' This test uses exact coordinate equality, not the 0.03125 tolerance,
                            ' and reads LineSeg on both segments. When oCompSeg1 starts where the
                            ' left step head ends, the joint is a plain Miter using only the O
                            ' values. Otherwise RectHead decides: the side adds its T unless the
                            ' head runs through, and the head adds HeadT only for Miter.
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                [CType] = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    Dist(0) = CSettings.LeftSideO
                                Else
                                    Dist(0) = CSettings.RightSideO
                                End If
                                Dist(1) = CSettings.HeadO
                            Else
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO
                                        Else
                                            Dist(0) = CSettings.RightSideO
                                        End If
                                        Dist(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        ' Mirror of the left step head with the outcomes swapped. Coincident
                        ' endpoints go through RectHead, where the side takes O plus T for each
                        ' listed type; the other case is the plain Miter with O values.
                        Case CSOrientation.RightStepHead
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            Else
                                [CType] = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    Dist(0) = CSettings.LeftSideO
                                Else
                                    Dist(0) = CSettings.RightSideO
                                End If
                                Dist(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head
                            ' A square side-to-head corner needs both the tolerance match on PI/2
                            ' and two lines. An arc near PI/2 drops to the next tests and takes
                            ' the ElseIf only when Ang is strictly above PI/2. Example: an arc
                            ' joint at Ang 1.56 goes to the final Else branch.
                            If Ang + 0.03125 > Math.PI / 2 And Ang - 0.03125 < Math.PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO
                                        Else
                                            Dist(0) = CSettings.RightSideO
                                        End If
                                        Dist(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO
                                        Else
                                            Dist(0) = CSettings.RightSideO
                                        End If
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            ElseIf Ang > Math.PI / 2 Then
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    [CType] = CSettings.RadExtEyeSide
                                Else
                                    [CType] = CSettings.PolyTrapSSide
                                End If
                                ' An arc that meets the side within 0.03125 of PI, a straight
                                ' continuation, is forced to Miter. w is the side's own O plus T,
                                ' chosen by oCompSeg1's orientation, or SideO + SideT when that
                                ' sum is 0.
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius) And Ang + 0.03125 > Math.PI And Ang - 0.03125 < Math.PI Then
                                    [CType] = ConstructionType.Miter
                                    Dim w As Single
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide And Not (CSettings.LeftSideO + CSettings.LeftSideT = 0) Then
                                        w = CSettings.LeftSideO + CSettings.LeftSideT
                                    ElseIf oCompSeg1.Orientation = CSOrientation.RightSide And Not (CSettings.RightSideO + CSettings.RightSideT = 0) Then
                                        w = CSettings.RightSideO + CSettings.RightSideT
                                    Else
                                        w = CSettings.SideO + CSettings.SideT
                                    End If
                                    ' The head width is compared with w. Example: LeftSideO 1 and
                                    ' LeftSideT 2 give w = 3; with HeadO + HeadT = 4 the result is
                                    ' {3, 4}, and with HeadO + HeadT = 2 it is {2, 2}.
                                    If CSettings.HeadO + CSettings.HeadT > w Then
                                        Dist(0) = w
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    ' Otherwise the type read from RadExtEyeSide or PolyTrapSSide
                                    ' decides. LapSillThrough, and any type not listed, assigns
                                    ' nothing and leaves zeros.
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                Dist(0) = CSettings.LeftSideO
                                            Else
                                                Dist(0) = CSettings.RightSideO
                                            End If
                                            Dist(1) = CSettings.HeadO
                                        Case ConstructionType.LapSideThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                Dist(0) = CSettings.LeftSideO
                                            Else
                                                Dist(0) = CSettings.RightSideO
                                            End If
                                            Dist(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            Else
                                ' Reached when Ang is below the square band, or near PI/2 with an
                                ' arc involved and not above it. The side adds its T for each
                                ' listed type, and the head adds HeadT unless the head runs
                                ' through.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    [CType] = CSettings.RadQEyeTSide
                                Else
                                    [CType] = CSettings.PolyTrapTSide
                                End If
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            Dist(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                    End Select
                ' Head first. For a sill, any arc selects RadEyeSill before the angle is looked
                ' at. For two lines the angle picks RectSill or PolyPointSill, with no separate
                ' type for angles above PI/2. The head takes HeadO + HeadT in each listed type,
                ' and the sill takes SillO alone only when the sill runs through.
                Case CSOrientation.Head
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                [CType] = CSettings.RadEyeSill
                            Else
                                If Ang + 0.03125 > Math.PI / 2 And Ang - 0.03125 < Math.PI / 2 Then
                                    [CType] = CSettings.RectSill
                                Else
                                    [CType] = CSettings.PolyPointSill
                                End If
                            End If
                            Select Case [CType]
                                Case ConstructionType.LapHeadThrough
                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                    Dist(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSideThrough
                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                    Dist(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                    Dist(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                    Dist(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            ' Head before side, square case: Dist(0) is the head and Dist(1) the
                            ' side. The head adds HeadT only for Miter, and the side drops its T
                            ' only when the side runs through.
                            If Ang + 0.03125 > Math.PI / 2 And Ang - 0.03125 < Math.PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Dist(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        Dist(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO
                                        Else
                                            Dist(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            ElseIf Ang > Math.PI / 2 Then
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    [CType] = CSettings.RadExtEyeSide
                                Else
                                    [CType] = CSettings.PolyTrapSSide
                                End If
                                ' With an arc involved, the head takes HeadO + HeadT in each
                                ' listed type, and the side keeps only its O when the side runs
                                ' through.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            Dist(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            Dist(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Dist(1) = CSettings.LeftSideO
                                            Else
                                                Dist(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Dim w As Single
                                            ' oCompSeg1 is the head here, so only oCompSeg2's
                                            ' orientation can match these tests. The side width
                                            ' falls back to SideO + SideT when that side's own O
                                            ' plus T is 0.
                                            If (oCompSeg1.Orientation = CSOrientation.LeftSide Or oCompSeg2.Orientation = CSOrientation.LeftSide) And Not (CSettings.LeftSideO + CSettings.LeftSideT = 0) Then
                                                w = CSettings.LeftSideO + CSettings.LeftSideT
                                            ElseIf (oCompSeg1.Orientation = CSOrientation.RightSide Or oCompSeg2.Orientation = CSOrientation.RightSide) And Not (CSettings.RightSideO + CSettings.RightSideT = 0) Then
                                                w = CSettings.RightSideO + CSettings.RightSideT
                                            Else
                                                w = CSettings.SideO + CSettings.SideT
                                            End If
                                            Dist(1) = w
                                            Dist(0) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                    ' This is an exact comparison with PI, unlike the tolerance
                                    ' used in the side-first branch. Only an arc joint that is
                                    ' exactly straight is turned into a Miter with the head width
                                    ' on both members, replacing whatever the Select above
                                    ' produced.
                                    If Ang = Math.PI Then
                                        [CType] = ConstructionType.Miter
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    ' Two lines above PI/2 give the same distances as the square
                                    ' case above, read from PolyTrapSSide.
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            Dist(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            Dist(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Dist(1) = CSettings.LeftSideO
                                            Else
                                                Dist(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Dist(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                End If
                            Else
                                ' Below PI/2 the head takes HeadO + HeadT in each listed type, and
                                ' the side drops its T only when the side runs through.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    [CType] = CSettings.RadQEyeTSide
                                Else
                                    [CType] = CSettings.PolyTrapTSide
                                End If
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO
                                        Else
                                            Dist(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' Head to step head ignores both the angle and the construction settings:
                        ' it is always Miter. Both take O plus T when either segment is an arc,
                        ' and HeadO when both are lines.
                        Case CSOrientation.LeftStepHead
                            [CType] = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                Dist(0) = CSettings.HeadO + CSettings.HeadT
                                Dist(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                Dist(0) = CSettings.HeadO
                                Dist(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.RightStepHead
                            [CType] = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                Dist(0) = CSettings.HeadO + CSettings.HeadT
                                Dist(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                Dist(0) = CSettings.HeadO
                                Dist(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head
                            ' Two arcs count as tangent when one's StartAngle exactly equals the
                            ' other's StartAngle + EndAngle, in either direction. Both then take
                            ' the full head width without reading a construction type. Example:
                            ' oCompSeg1 with StartAngle 0 and EndAngle 1 against oCompSeg2 with
                            ' StartAngle 1 matches.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                If oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or _
                                   oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then      'tangent radii
                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                    Dist(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    [CType] = CSettings.RadGothicHead
                                    Select Case [CType]
                                        ' Non-tangent arcs read RadGothicHead. With
                                        ' LapHeadThrough, a larger CenterX on oCompSeg1 gives both
                                        ' members the full width; otherwise oCompSeg2 is held to
                                        ' HeadO. Types other than the two listed leave zeros.
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                Dist(0) = CSettings.HeadO + CSettings.HeadT
                                                Dist(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                Dist(0) = CSettings.HeadO + CSettings.HeadT
                                                Dist(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.Miter
                                            Dist(0) = CSettings.HeadO + CSettings.HeadT
                                            Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                ' One line and one arc under a head take the full head width on
                                ' both, with no construction type read.
                                Dist(0) = CSettings.HeadO + CSettings.HeadT
                                Dist(1) = CSettings.HeadO + CSettings.HeadT
                            Else                                    'both ComponentSegment are Linear Segments
                                ' Exact StartY = EndY on either line marks it horizontal.
                                ' PolyClipHead is read into CType, but both distances are the full
                                ' head width whatever it holds.
                                If oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                    [CType] = CSettings.PolyClipHead
                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                    Dist(1) = CSettings.HeadO + CSettings.HeadT
                                Else            'both ComponentSegments are not Horizontal
                                    [CType] = CSettings.PolyPointHead
                                    Select Case [CType]
                                        Case ConstructionType.LapHeadThrough
                                            ' With LapHeadThrough, the result depends on which
                                            ' line has the smaller StartX and on whether
                                            ' oCompSeg1's joinery angle at the matching end
                                            ' reaches PI/2. Example: oCompSeg1 starting further
                                            ' left with JoineryEndAngle 2.0 gives {HeadO, HeadO +
                                            ' HeadT}. Starting further right with
                                            ' JoineryStartAngle 1.0 gives {HeadO + HeadT, HeadO}.
                                            If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then     'oCompSeg1 is Left of oCompSeg2
                                                If oCompSeg1.JoineryEndAngle >= (Math.PI / 2) Then          'oCompSeg1 is To Left of oCompSeg2
                                                    Dist(0) = CSettings.HeadO
                                                    Dist(1) = CSettings.HeadO + CSettings.HeadT
                                                Else                                            'oCompSeg1 is to Right of oCompSeg2
                                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                                    Dist(1) = CSettings.HeadO + CSettings.HeadT
                                                End If
                                            Else                                                'oCompSeg1 is Right of oCompSeg2
                                                If oCompSeg1.JoineryStartAngle >= (Math.PI / 2) Then        'oCompSeg1 is To Left of oCompSeg2
                                                    Dist(0) = CSettings.HeadO
                                                    Dist(1) = CSettings.HeadO
                                                Else                                            'oCompSeg1 is to Right of oCompSeg2
                                                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                                                    Dist(1) = CSettings.HeadO
                                                End If
                                            End If
                                        ' LapSideThrough and LapSillThrough assign nothing, so the
                                        ' result is zeros.
                                        Case ConstructionType.LapSideThrough     'unkown actions
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Dist(0) = CSettings.HeadO + CSettings.HeadT
                                            Dist(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            End If
                    End Select

                ' Left step head first: only LeftSide and Head partners assign distances, so a
                ' RightSide or sill partner gets zeros. With exactly coincident endpoints,
                ' RectHead picks the distances (Dist(0) the head, Dist(1) the left side);
                ' otherwise a plain Miter uses the two O values.
                Case CSOrientation.LeftStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill      'unknown actions
                        Case CSOrientation.LeftSide
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Dist(0) = CSettings.HeadO
                                        Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        Dist(1) = CSettings.LeftSideO
                                    Case ConstructionType.Miter
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        Dist(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSillThrough

                                End Select
                            Else
                                [CType] = ConstructionType.Miter
                                Dist(0) = CSettings.HeadO
                                Dist(1) = CSettings.LeftSideO
                            End If
                        Case CSOrientation.RightSide  'unknown actions
                        Case CSOrientation.LeftStepHead

                        Case CSOrientation.RightStepHead

                        ' Step head to head is always Miter with HeadO on both, matching the
                        ' head-first result for two lines.
                        Case CSOrientation.Head
                            [CType] = ConstructionType.Miter
                            Dist(0) = CSettings.HeadO
                            Dist(1) = CSettings.HeadO
                    End Select

                ' Right step head first mirrors the left one with the outcomes swapped. Coincident
                ' endpoints give a plain Miter with O values; otherwise RectHead chooses.
                Case CSOrientation.RightStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill      'unknown actions
                        Case CSOrientation.LeftSide  'unknown actions
                        Case CSOrientation.RightSide
                            If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                [CType] = ConstructionType.Miter
                                Dist(0) = CSettings.HeadO
                                Dist(1) = CSettings.RightSideO
                            Else
                                [CType] = CSettings.RectHead
                                Select Case [CType]
                                    Case ConstructionType.LapHeadThrough
                                        Dist(0) = CSettings.HeadO
                                        Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSideThrough
                                        Dist(0) = CSettings.HeadO
                                        Dist(1) = CSettings.RightSideO
                                    Case ConstructionType.Miter
                                        Dist(0) = CSettings.HeadO + CSettings.HeadT
                                        Dist(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSillThrough

                                End Select
                            End If
                        Case CSOrientation.LeftStepHead

                        Case CSOrientation.RightStepHead

                        Case CSOrientation.Head
                            [CType] = ConstructionType.Miter
                            Dist(0) = CSettings.HeadO
                            Dist(1) = CSettings.HeadO
                    End Select

                ' An octagon head first ignores oCompSeg2's orientation and always returns the
                ' full head width for both as a Miter.
                Case CSOrientation.OctagonHead
                    [CType] = ConstructionType.Miter
                    Dist(0) = CSettings.HeadO + CSettings.HeadT
                    Dist(1) = CSettings.HeadO + CSettings.HeadT
            End Select
        End If

        ' Cut-angle stage. With two lines, ang is still the joinery angle picked at the top. A
        ' Miter splits the corner evenly as PI/2 - ang/2: a square joint (ang = PI/2) gives PI/4,
        ' and ang = 2PI/3 gives PI/6.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            If [CType] = ConstructionType.Miter Then
                ' The same 0.03125 endpoint test as at the top, here with Single literals, decides
                ' which ends are cut. If oCompSeg1 starts where oCompSeg2 ends, oCompSeg1's start
                ' and oCompSeg2's end get the angle; otherwise oCompSeg2's start and oCompSeg1's
                ' end do.
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = (Math.PI / 2) - ((ang) / 2)
                    oCompSeg2.EndCutAngle = (Math.PI / 2) - ((ang) / 2)
                Else
                    oCompSeg2.StartCutAngle = (Math.PI / 2) - ((ang) / 2)
                    oCompSeg1.EndCutAngle = (Math.PI / 2) - ((ang) / 2)
                End If
            Else
                ' Non-miter types cut only the deviation from square, |ang - PI/2|. A square joint
                ' gives 0, and ang = 2.0 gives about 0.4292 on both ends.
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = Math.Abs(ang - (Math.PI / 2))
                    oCompSeg2.EndCutAngle = Math.Abs(ang - (Math.PI / 2))
                Else
                    oCompSeg2.StartCutAngle = Math.Abs(ang - (Math.PI / 2))
                    oCompSeg1.EndCutAngle = Math.Abs(ang - (Math.PI / 2))
                End If
            End If
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            ' Two arcs: oCompSeg2 is left unchanged. The sign of oCompSeg1.StartCutAngle picks
            ' which of its ends is set to 0: the end if the start is already 0 or more, otherwise
            ' the start.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = 0
            Else
                oCompSeg1.StartCutAngle = 0
            End If
        Else
            Dim DFlip As Integer = 1
            Dim LS As LineSegment                           'Linear Segment
            Dim oCompSeg As CompSegment                   'Component Segment which is a Linear Segment
            Dim P1 As New Point, P2 As New Point
            Dim RS As RadiusSegment                   'Radius Segment
            Dim oCompSeg02 As CompSegment                 'Component Segment which is a Radius Segment
            ' The line is placed in oCompSeg and the arc in oCompSeg02, whichever argument each
            ' came from. The line is reversed whenever it is the second of the pair, and DFlip =
            ' -1 then negates the first distance passed to GetConnectionLoc.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                oCompSeg = oCompSeg1
                oCompSeg02 = oCompSeg2
                If Not oCompSeg1First Then               'oCompSeg2 is first.  Therefor Flip oCompSeg back.
                    ' The new LineSegment swaps the old start and end. LineSeg is then assigned
                    ' from Seg so that both properties read the reversed line.
                    oCompSeg.Seg = New LineSegment(oCompSeg.LineSeg.EndX, oCompSeg.LineSeg.EndY, oCompSeg.LineSeg.StartX, oCompSeg.LineSeg.StartY)
                    oCompSeg.LineSeg = oCompSeg.Seg
                    DFlip = -1
                End If
            Else
                oCompSeg02 = oCompSeg1
                oCompSeg = oCompSeg2
                If oCompSeg1First Then               'These must be moved to the correct positions
                    oCompSeg.Seg = New LineSegment(oCompSeg.LineSeg.EndX, oCompSeg.LineSeg.EndY, oCompSeg.LineSeg.StartX, oCompSeg.LineSeg.StartY)
                    oCompSeg.LineSeg = oCompSeg.Seg
                    DFlip = -1
                End If
            End If
            LS = oCompSeg.LineSeg
            RS = oCompSeg02.RadSeg

            ' Two points are located with GetConnectionLoc from the line member's distance,
            ' multiplied by DFlip, and a head distance; their separation derives the cut angle
            ' below. LeftSide and RightSide use their own O and T, while Head uses SideO and
            ' SideT.
            Select Case oCompSeg.Orientation
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide
                    Select Case [CType]
                        ' LapHeadThrough holds the head distance at HeadO for both points and
                        ' varies only the line member's distance, between O and O + T.
                        Case ConstructionType.LapHeadThrough
                            If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.LeftSideO, CSettings.HeadO)
                                P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.RightSideO, CSettings.HeadO)
                                P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.SideO, CSettings.HeadO)
                                P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If
                        ' LapSideThrough does the same with the head distance at HeadO + HeadT.
                        Case ConstructionType.LapSideThrough
                            If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                            ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                            Else
                                P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                            End If
                        ' LapSillThrough sets no points, so P1 and P2 keep the values from their
                        ' declaration.
                        Case ConstructionType.LapSillThrough
                        Case ConstructionType.Miter
                            ' This is an exact comparison with PI. The points are set directly
                            ' so that their distance is the side's T, or HeadT for a head. The
                            ' acos below then gives 0.
                            If ang = Math.PI Then
                                P1.X = 0
                                P1.Y = 0
                                If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                    P2.X = CSettings.LeftSideT
                                ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                    P2.X = CSettings.RightSideT
                                Else
                                    P2.X = CSettings.HeadT
                                End If
                                P2.Y = 0
                            Else
                                ' Miter moves both distances together: P1 at the outer pair (O + T
                                ' with HeadO + HeadT) and P2 at the inner pair (O with HeadO).
                                If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                    P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                                    P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.LeftSideO, CSettings.HeadO)
                                ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                    P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                                    P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.RightSideO, CSettings.HeadO)
                                Else
                                    P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                    P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.SideO, CSettings.HeadO)
                                End If
                            End If
                    End Select

                Case CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    ' Step heads use HeadO and HeadO + HeadT for both distances, regardless of
                    ' CType.
                    P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.HeadO, CSettings.HeadO)
                    P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)

                Case CSOrientation.Sill
                    ' A sill line follows the side patterns with SillO and SillT in place of the
                    ' side values. LapSideThrough sets no points.
                    Select Case [CType]
                        Case ConstructionType.LapHeadThrough
                            P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.SillO, CSettings.HeadO)
                            P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                        Case ConstructionType.LapSillThrough
                            P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.SillO, CSettings.HeadO + CSettings.HeadT)
                            P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            P1 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                            P2 = GetConnectionLoc(oCompSeg, oCompSeg02, DFlip * CSettings.SillO, CSettings.HeadO)
                    End Select
            End Select

            Dim MAngle As Double
            ' MAngle is the straight-line distance between P1 and P2, not an angle. Taking Acos of
            ' the member's T divided by it gives the cut angle: T 2 and distance 4 give Acos(0.5)
            ' = PI/3, about 1.047, and a distance equal to T gives 0. If T exceeds the distance,
            ' Math.Acos returns NaN.
            MAngle = Math.Sqrt((P1.X - P2.X) ^ 2 + (P1.Y - P2.Y) ^ 2)
            ' Coincident points (distance 0) give 0 instead of dividing by zero. When MAngle is
            ' positive but the line's orientation is none of those listed, ang keeps its earlier
            ' value.
            If MAngle > 0 Then
                Select Case oCompSeg.Orientation
                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                        ang = Math.Acos(CSettings.HeadT / MAngle)
                    Case CSOrientation.LeftSide
                        ang = Math.Acos(CSettings.LeftSideT / MAngle)
                    Case CSOrientation.RightSide
                        ang = Math.Acos(CSettings.RightSideT / MAngle)
                    Case CSOrientation.Sill
                        ang = Math.Acos(CSettings.SillT / MAngle)
                End Select
            Else
                ang = 0
            End If
            ' Only oCompSeg1's cut angle is written here; oCompSeg1 may be either the line or the
            ' arc. The sign of its StartCutAngle picks which end is set, as in the two-arc case.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = ang
            Else
                oCompSeg1.StartCutAngle = ang
            End If

        End If
        ' Returns the two distances. The cut angles have already been written onto the segments
        ' passed ByRef.
        Return Dist

    End Function
#End Region


End Class
