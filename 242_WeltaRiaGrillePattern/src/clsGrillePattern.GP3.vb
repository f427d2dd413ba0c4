' Decides how two adjoining composite segments of the GP3 grille pattern are joined. GetSettings
' returns a two-element Single array built from the O and T fields of CompSettings for the two
' members. It also writes StartCutAngle and EndCutAngle onto the ByRef segments. Three stages
' share the local JoineryAngle and ConstType: a joint angle is read from oCompSeg1's joinery
' angles, then the orientation pair and angle band choose a construction type and fill the array,
' and last the segment types decide how cut angles are derived, with line/arc pairs placing two
' points through GetConnectionLoc.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Math

Partial Public Class GP3
    Inherits clsGrillePattern

#Region " Private Methods "

    ''' <summary>
    ''' oCompSeg1First matters only in the final line/arc stage. There it says which of the two
    ''' segments comes first, and the line is reversed when it is not that one. The array is
    ''' returned even when no branch assigns it, in which case both entries are 0, so orientation
    ''' pairs with no rule yield zeros rather than an error.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByRef CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()

        ' oArray(1) declares two elements, indexes 0 and 1, both starting at 0. Where a branch
        ' tells the members apart, index 0 holds the value for oCompSeg1's orientation and index 1
        ' the value for oCompSeg2's.
        Dim oArray(1) As Single
        ' ConstType keeps the enum's default unless a branch assigns it. The cut-angle stage at
        ' the end reads it, so a pair that assigns nothing still reaches that stage with the
        ' default value.
        Dim ConstType As ConstructionType
        ' JoineryAngle first serves as a scratch angle for locating arc end points and is then
        ' overwritten with the joint angle in radians. When both segments are arcs the first block
        ' does not run and it stays 0. That fails every later near-PI/2, near-PI and
        ' greater-than-PI/2 test, so arc/arc pairs land in the final Else of each angle test.
        Dim JoineryAngle As Double

        ' VB's Or evaluates both operands. The block runs when at least one segment is a line, and
        ' only such pairs get a measured joint angle.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Or oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            '****These constant are used because the Joinery Angle gets decimals places out.
            Dim Seg1X As Double
            Dim Seg1Y As Double
            Dim Seg2X As Double
            Dim Seg2Y As Double

            ' The first segment contributes its start point and the second its end point, so the
            ' test below asks whether the first segment starts where the second one ends.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                Seg1X = oCompSeg1.LineSeg.StartX
                Seg1Y = oCompSeg1.LineSeg.StartY
            Else
                ' For an arc, EndAngle is added to StartAngle, so EndAngle acts as a sweep
                ' measured from StartAngle. For example, centre (10, 10), radius 5, StartAngle 0
                ' and EndAngle PI/2 give the angle PI/2, and the point is (10 + 5·cos(PI/2), 10 +
                ' 5·sin(PI/2)) = (10, 15).
                JoineryAngle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                Seg1X = oCompSeg1.RadSeg.CenterX + (oCompSeg1.RadSeg.Radius * Cos(JoineryAngle))
                Seg1Y = oCompSeg1.RadSeg.CenterY + (oCompSeg1.RadSeg.Radius * Sin(JoineryAngle))
            End If

            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                Seg2X = oCompSeg2.LineSeg.EndX
                Seg2Y = oCompSeg2.LineSeg.EndY
            Else
                ' For the second segment as an arc, only StartAngle is used, giving the point
                ' where the arc begins. With centre (0, 0), radius 4 and StartAngle PI, the point
                ' is (−4, 0) up to the rounding of Sin(PI).
                JoineryAngle = oCompSeg2.RadSeg.StartAngle
                Seg2X = oCompSeg2.RadSeg.CenterX + (oCompSeg2.RadSeg.Radius * Cos(JoineryAngle))
                Seg2Y = oCompSeg2.RadSeg.CenterY + (oCompSeg2.RadSeg.Radius * Sin(JoineryAngle))
            End If

            ' Both coordinates must agree within 1/32 of a unit. VB's / is floating division, so 1
            ' / 32 is 0.03125 and the test is a box of ±0.03125 around Seg2X, Seg2Y rather than an
            ' exact match. Because the comparisons are strict, a difference of exactly 0.03125
            ' counts as no match.
            If Seg1X + 1 / 32 > Seg2X And Seg1X - 1 / 32 < Seg2X _
                And Seg1Y + 1 / 32 > Seg2Y And Seg1Y - 1 / 32 < Seg2Y _
            Then
                ' When the first segment starts where the second ends, the joint is at the first
                ' segment's start and its JoineryStartAngle is used; otherwise JoineryEndAngle is
                ' used. Only oCompSeg1's joinery angles are read here.
                JoineryAngle = oCompSeg1.JoineryStartAngle
            Else
                JoineryAngle = oCompSeg1.JoineryEndAngle
            End If

        ElseIf oCompSeg1.Seg.SegmentType <> SegmentTypes.Line AndAlso oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then

        End If

        'Get Construction type
        If oCompSeg1.Orientation = CSOrientation.None Or oCompSeg2.Orientation = CSOrientation.None Then
            ' If either segment has no orientation, both entries get SillO and the angle-based
            ' selection is skipped. ConstType stays at its default for the cut-angle stage.
            oArray(0) = CSettings.SillO
            oArray(1) = CSettings.SillO

        Else
            ' The outer Select keys on the first segment's orientation and the inner one on the
            ' second's. Each inner case either takes ConstType from a CompSettings field chosen by
            ' the shape of the joint or fixes it to Miter. It then gives each member either its O
            ' value alone or its O + T sum, according to that type. Empty cases leave both entries
            ' at 0.
            Select Case oCompSeg1.Orientation
                Case CSOrientation.Sill
                    Select Case oCompSeg2.Orientation
                        ' A sill meeting a sill assigns nothing, so the array stays {0, 0}.
                        Case CSOrientation.Sill
                            'no overlap allowed
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            ' The near-right-angle test accepts JoineryAngle strictly within 1/32
                            ' radian (about 1.79 degrees) of PI/2, that is between about 1.5395
                            ' and 1.6020. For example, 1.58 takes this branch, 1.62 goes to the
                            ' greater-than branch and 1.50 to the final Else. The same 1/32
                            ' tolerance is used for points and for angles.
                            If JoineryAngle + 1 / 32 > PI / 2 And JoineryAngle - 1 / 32 < PI / 2 Then
                                ConstType = CSettings.RectSill
                                oArray(0) = CSettings.SillO
                                ' With a sill first, the sill keeps SillO in the rectangular case
                                ' and only the side entry varies. LapSideThrough gives the side
                                ' its O value, while Miter and LapSillThrough give it O + T.
                                ' LapHeadThrough assigns nothing to index 1.
                                Select Case ConstType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO
                                        Else
                                            oArray(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.Miter, ConstructionType.LapSillThrough
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            ElseIf JoineryAngle > PI / 2 Then
                                ' Angles above the near-right band use the PolyParaSill setting.
                                ' Here only Miter extends the sill entry to SillO + SillT; both
                                ' lap types keep SillO.
                                ConstType = CSettings.PolyParaSill
                                Select Case ConstType
                                    Case ConstructionType.LapSideThrough
                                        oArray(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO
                                        Else
                                            oArray(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        oArray(0) = CSettings.SillO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        oArray(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            Else
                                ' Angles below the band, and the 0 left for arc/arc pairs, use
                                ' PolyPointSill. Every listed type gives the sill SillO + SillT,
                                ' and only LapSideThrough cuts the side back to its O value.
                                ConstType = CSettings.PolyPointSill
                                Select Case ConstType
                                    Case ConstructionType.LapSideThrough
                                        oArray(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO
                                        Else
                                            oArray(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        oArray(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.Miter
                                        oArray(0) = CSettings.SillO + CSettings.SillT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' Step heads meeting a sill have no rule and leave {0, 0}.
                        Case CSOrientation.LeftStepHead
                        Case CSOrientation.RightStepHead
                        Case CSOrientation.Head
                            ' A sill meeting a head does not look at JoineryAngle: a line/line
                            ' pair takes PolyPointSill and a pair involving an arc takes
                            ' RadEyeSill. Every handled type gives the sill SillO + SillT, and
                            ' only LapHeadThrough trims the head to HeadO.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ConstType = CSettings.PolyPointSill
                            Else
                                ConstType = CSettings.RadEyeSill
                            End If
                            Select Case ConstType
                                Case ConstructionType.LapHeadThrough
                                    oArray(0) = CSettings.SillO + CSettings.SillT
                                    oArray(1) = CSettings.HeadO
                                Case ConstructionType.LapSillThrough
                                    oArray(0) = CSettings.SillO + CSettings.SillT
                                    oArray(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    oArray(0) = CSettings.SillO + CSettings.SillT
                                    oArray(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                    End Select
                ' With a side first, the entries are assigned independently of the sill-first
                ' branches, so the two must be checked and changed separately. For example, in the
                ' rectangular case LapSideThrough here gives the side its O value and the sill
                ' SillO + SillT, whereas sill-first gives both plain O values.
                Case CSOrientation.LeftSide, CSOrientation.RightSide
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            If JoineryAngle + 1 / 32 > PI / 2 And JoineryAngle - 1 / 32 < PI / 2 Then
                                ConstType = CSettings.RectSill
                                Select Case ConstType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO
                                        Else
                                            oArray(0) = CSettings.RightSideO
                                        End If
                                        oArray(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            ElseIf JoineryAngle > PI / 2 Then
                                ConstType = CSettings.PolyParaSill
                                Select Case ConstType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO
                                        Else
                                            oArray(0) = CSettings.RightSideO
                                        End If
                                        oArray(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapHeadThrough
                                End Select
                            Else
                                ' In the PolyPointSill band every listed type gives the side its O
                                ' + T sum. LapSillThrough is the only one that leaves the sill at
                                ' SillO.
                                ConstType = CSettings.PolyPointSill
                                Select Case ConstType
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.SillO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            End If
                        ' Two sides meeting, in either order, assign nothing.
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                        Case CSOrientation.LeftStepHead
                            ' This compares the first segment's start with the second's end by
                            ' exact equality, without the 1/32 tolerance, and reads LineSeg on
                            ' both segments. When they coincide, the joint is a fixed Miter with
                            ' the side at its O value and the head at HeadO; otherwise the
                            ' RectHead setting decides.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                ConstType = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    oArray(0) = CSettings.LeftSideO
                                Else
                                    oArray(0) = CSettings.RightSideO
                                End If
                                oArray(1) = CSettings.HeadO
                            Else
                                ' Under RectHead, LapHeadThrough keeps both plain O values and
                                ' LapSideThrough gives the side O + T but the head HeadO. Miter
                                ' gives both sums.
                                ConstType = CSettings.RectHead
                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO
                                        Else
                                            oArray(0) = CSettings.RightSideO
                                        End If
                                        oArray(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        Case CSOrientation.RightStepHead
                            ' For a right step head the outcome of the same exact start/end test
                            ' is reversed relative to the left step head. Coinciding ends go to
                            ' the RectHead setting, and non-coinciding ends get the fixed Miter
                            ' with plain O values.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                ConstType = CSettings.RectHead
                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                End Select
                            Else
                                ConstType = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                    oArray(0) = CSettings.LeftSideO
                                Else
                                    oArray(0) = CSettings.RightSideO
                                End If
                                oArray(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head
                            ' The rectangular-head rule needs both the near-right angle and two
                            ' lines. A pair containing an arc, even at PI/2, falls through to the
                            ' other bands.
                            If JoineryAngle + 1 / 32 > PI / 2 And JoineryAngle - 1 / 32 < PI / 2 And _
                                oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line _
                                Then
                                ConstType = CSettings.RectHead

                                ' Under RectHead, LapHeadThrough gives both plain O values and
                                ' LapSideThrough gives the side O but the head HeadO + HeadT.
                                ' Miter gives both sums, and LapSillThrough leaves {0, 0}.
                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO
                                        Else
                                            oArray(0) = CSettings.RightSideO
                                        End If
                                        oArray(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO
                                        Else
                                            oArray(0) = CSettings.RightSideO
                                        End If
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                        'Do Nothing
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                End Select


                            ElseIf JoineryAngle > PI / 2 Then
                                ' For angles above the band, an arc in the pair selects
                                ' RadExtEyeSide and two lines select PolyTrapSSide. That choice
                                ' holds unless the square-trap check below replaces it.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                    ConstType = CSettings.RadExtEyeSide
                                Else
                                    ConstType = CSettings.PolyTrapSSide
                                End If

                                'Check for square trap
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle) And _
                                    JoineryAngle + 1 / 32 > PI And JoineryAngle - 1 / 32 < PI Then
                                    ' In the square-trap case (an arc in the pair and JoineryAngle
                                    ' within 1/32 of PI) Miter is forced whatever the setting
                                    ' says. SingleSideLength is the side's O + T, taken from the
                                    ' left or right fields matching oCompSeg1 when that sum is
                                    ' non-zero and otherwise from SideO + SideT. For example,
                                    ' LeftSideO = 0 and LeftSideT = 0 with SideO = 1 and SideT =
                                    ' 0.5 gives 1.5.
                                    ConstType = ConstructionType.Miter
                                    Dim SingleSideLength As Single
                                    If oCompSeg1.Orientation = CSOrientation.LeftSide And CSettings.LeftSideO + CSettings.LeftSideT <> 0 Then
                                        SingleSideLength = CSettings.LeftSideO + CSettings.LeftSideT
                                    ElseIf oCompSeg1.Orientation = CSOrientation.RightSide And CSettings.RightSideO + CSettings.RightSideT <> 0 Then
                                        SingleSideLength = CSettings.RightSideO + CSettings.RightSideT
                                    Else
                                        SingleSideLength = CSettings.SideO + CSettings.SideT
                                    End If

                                    ' When HeadO + HeadT exceeds the side length, each member
                                    ' keeps its own sum; otherwise both entries take the head sum.
                                    ' A side of 1.5 and a head of 2 give {1.5, 2}; a side of 3 and
                                    ' a head of 2 give {2, 2}.
                                    If (CSettings.HeadO + CSettings.HeadT > SingleSideLength) Then
                                        oArray(0) = SingleSideLength
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    Select Case ConstType
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                oArray(0) = CSettings.LeftSideO
                                            Else
                                                oArray(0) = CSettings.RightSideO
                                            End If
                                            oArray(1) = CSettings.HeadO

                                        Case ConstructionType.LapSideThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                oArray(0) = CSettings.LeftSideO
                                            Else
                                                oArray(0) = CSettings.RightSideO
                                            End If
                                            oArray(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                            'Do nothing
                                        Case ConstructionType.Miter
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                                oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                            oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select

                                End If
                            Else
                                ' Angles below the band, including the 0 from an arc/arc pair, use
                                ' RadQEyeTSide when an arc is present and PolyTrapTSide otherwise.
                                ' Every handled type except LapSillThrough gives the side its O +
                                ' T sum, and only LapHeadThrough trims the head to HeadO.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                    ConstType = CSettings.RadQEyeTSide
                                Else
                                    ConstType = CSettings.PolyTrapTSide
                                End If

                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                        'Do nothing
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then
                                            oArray(0) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(0) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If

                    End Select
                ' With a head first, index 0 is the head's entry and index 1 the other member's.
                Case CSOrientation.Head
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                            ' Here an arc in the pair wins over the angle test, so RadEyeSill is
                            ' chosen even at a near-right angle; only line/line pairs reach
                            ' RectSill or PolyPointSill. Every handled type gives the head HeadO +
                            ' HeadT, and only LapSillThrough trims the sill to SillO.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                ConstType = CSettings.RadEyeSill
                            ElseIf JoineryAngle + 1 / 32 > PI / 2 And JoineryAngle - 1 / 32 < PI / 2 Then
                                ConstType = CSettings.RectSill
                            Else
                                ConstType = CSettings.PolyPointSill
                            End If
                            Select Case ConstType
                                Case ConstructionType.LapHeadThrough
                                    oArray(0) = CSettings.HeadO + CSettings.HeadT
                                    oArray(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSideThrough
                                    oArray(0) = CSettings.HeadO + CSettings.HeadT
                                    oArray(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    oArray(0) = CSettings.HeadO + CSettings.HeadT
                                    oArray(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    oArray(0) = CSettings.HeadO + CSettings.HeadT
                                    oArray(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            If JoineryAngle + 1 / 32 > PI / 2 And JoineryAngle - 1 / 32 < PI / 2 And _
                                oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                                ' A head meeting a side at a near-right angle with two lines uses
                                ' RectHead. LapHeadThrough keeps the head at HeadO and gives the
                                ' side O + T, LapSideThrough gives both plain O values, and Miter
                                ' gives both sums.
                                ConstType = CSettings.RectHead

                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        oArray(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        oArray(0) = CSettings.HeadO
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO
                                        Else
                                            oArray(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        'Do Nothing
                                    Case ConstructionType.Miter
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select

                            ElseIf JoineryAngle > PI / 2 Then
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                    ConstType = CSettings.RadExtEyeSide
                                Else
                                    ConstType = CSettings.PolyTrapSSide
                                End If

                                ' Above the band the arc and line cases differ: with an arc
                                ' present, the head gets HeadO + HeadT for every handled type,
                                ' while with two lines the lap types give the head only HeadO.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                    Select Case ConstType
                                        Case ConstructionType.LapHeadThrough
                                            oArray(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            oArray(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                oArray(1) = CSettings.LeftSideO
                                            Else
                                                oArray(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                            'Do nothing
                                        Case ConstructionType.Miter
                                            ' The side length here checks both segments'
                                            ' orientations, so it finds the side whichever of the
                                            ' two carries it. It falls back to SideO + SideT when
                                            ' the matching left or right sum is 0.
                                            Dim SingleSideLength As Single
                                            If (oCompSeg1.Orientation = CSOrientation.LeftSide Or oCompSeg2.Orientation = CSOrientation.LeftSide) _
                                                And CSettings.LeftSideO + CSettings.LeftSideT <> 0 Then
                                                SingleSideLength = CSettings.LeftSideO + CSettings.LeftSideT
                                            ElseIf (oCompSeg1.Orientation = CSOrientation.RightSide Or oCompSeg2.Orientation = CSOrientation.RightSide) _
                                                And CSettings.RightSideO + CSettings.RightSideT <> 0 Then
                                                SingleSideLength = CSettings.RightSideO + CSettings.RightSideT
                                            Else
                                                SingleSideLength = CSettings.SideO + CSettings.SideT
                                            End If
                                            oArray(1) = SingleSideLength
                                            oArray(0) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                    ' This square-trap override runs after the Select. For an arc
                                    ' pair within 1/32 of PI, it replaces whatever the
                                    ' construction type produced with HeadO + HeadT in both
                                    ' entries and sets ConstType to Miter. JoineryAngle > PI/2
                                    ' already holds here, so nearness to PI is the only extra
                                    ' condition.
                                    If JoineryAngle + 1 / 32 > PI And JoineryAngle - 1 / 32 < PI Then 'Square Trap
                                        ConstType = ConstructionType.Miter
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    Select Case ConstType
                                        Case ConstructionType.LapHeadThrough
                                            oArray(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            oArray(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                oArray(1) = CSettings.LeftSideO
                                            Else
                                                oArray(1) = CSettings.RightSideO
                                            End If
                                        Case ConstructionType.LapSillThrough
                                            'Do nothing
                                        Case ConstructionType.Miter
                                            oArray(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                                oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                            Else
                                                oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                            End If
                                    End Select
                                End If

                            Else
                                ' In the lowest band the head gets HeadO + HeadT for every handled
                                ' type, and only LapSideThrough gives the side its plain O value.
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                    ConstType = CSettings.RadQEyeTSide
                                Else
                                    ConstType = CSettings.PolyTrapTSide
                                End If
                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO
                                        Else
                                            oArray(1) = CSettings.RightSideO
                                        End If
                                    Case ConstructionType.LapSillThrough
                                        'Do nothing
                                    Case ConstructionType.Miter
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then
                                            oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                        Else
                                            oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                        End If
                                End Select
                            End If
                        ' A head meeting either step head is treated as Miter: an arc in the pair
                        ' gives both entries HeadO + HeadT, and two lines give both HeadO.
                        Case CSOrientation.LeftStepHead
                            ConstType = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                oArray(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                oArray(0) = CSettings.HeadO
                                oArray(1) = CSettings.HeadO
                            End If

                        Case CSOrientation.RightStepHead
                            ConstType = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                oArray(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                oArray(0) = CSettings.HeadO
                                oArray(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head
                            ' Two arcs meeting head to head are tested for adjacency by exact
                            ' angle equality: one arc's StartAngle plus its EndAngle sweep must
                            ' equal the other's StartAngle. Adjacent arcs get HeadO + HeadT on
                            ' both sides without assigning ConstType, and other arc pairs use
                            ' RadGothicHead.
                            If oCompSeg1.Seg.SegmentType = SegmentTypes.Circle And oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                '180 deg pi
                                If oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or _
                                    oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then
                                    oArray(0) = CSettings.HeadO + CSettings.HeadT
                                    oArray(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ConstType = CSettings.RadGothicHead
                                    Select Case ConstType
                                        Case ConstructionType.LapHeadThrough
                                            ' Under LapHeadThrough, if the first arc's CenterX is
                                            ' greater, both entries get HeadO + HeadT; otherwise,
                                            ' including equal centres, the second member is
                                            ' trimmed to HeadO. RadGothicHead values other than
                                            ' LapHeadThrough and Miter leave {0, 0}.
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                                oArray(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                                oArray(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.Miter
                                            oArray(0) = CSettings.HeadO + CSettings.HeadT
                                            oArray(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select

                                End If
                            ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Or oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
                                ' One arc and one line meeting as heads take HeadO + HeadT on both
                                ' sides without reading the settings.
                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                oArray(1) = CSettings.HeadO + CSettings.HeadT
                            ElseIf oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                                ConstType = CSettings.PolyClipHead
                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                oArray(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                ' Otherwise the two head lines use PolyPointHead. Only
                                ' LapHeadThrough and Miter fill the array; LapSideThrough and
                                ' LapSillThrough assign nothing.
                                ConstType = CSettings.PolyPointHead
                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        ' Under LapHeadThrough, the first line's start X relative
                                        ' to the second's decides which of oCompSeg1's joinery
                                        ' angles is read, and a value of PI/2 or more trims
                                        ' entries to HeadO. For example, with the first line
                                        ' starting further left and JoineryEndAngle = 2.0, the
                                        ' result is {HeadO, HeadO + HeadT}; with JoineryEndAngle =
                                        ' 1.0 both entries are sums.
                                        If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                            If oCompSeg1.JoineryEndAngle >= PI / 2 Then
                                                oArray(0) = CSettings.HeadO
                                                oArray(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                                oArray(1) = CSettings.HeadO + CSettings.HeadT
                                            End If
                                        Else
                                            If oCompSeg1.JoineryStartAngle >= PI / 2 Then
                                                oArray(0) = CSettings.HeadO
                                                oArray(1) = CSettings.HeadO
                                            Else
                                                oArray(0) = CSettings.HeadO + CSettings.HeadT
                                                oArray(1) = CSettings.HeadO
                                            End If
                                        End If
                                    Case ConstructionType.LapSideThrough
                                        'Do nothing
                                    Case ConstructionType.LapSillThrough
                                        'Do nothing
                                    Case ConstructionType.Miter
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        oArray(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                    End Select
                ' A left step head first has rules only for a left side and a head. A sill, a
                ' right side or either step head leaves {0, 0}.
                Case CSOrientation.LeftStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                        Case CSOrientation.LeftSide
                            ' Exact equality decides between two outcomes. If the step head starts
                            ' where the left side ends, the RectHead setting applies; otherwise
                            ' the result is a fixed Miter with HeadO and LeftSideO. Index 0 holds
                            ' the step head's head values.
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                'overlapping allowed
                                ConstType = CSettings.RectHead
                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        oArray(0) = CSettings.HeadO
                                        oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        oArray(1) = CSettings.LeftSideO
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        oArray(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                End Select
                            Else
                                ConstType = ConstructionType.Miter
                                oArray(0) = CSettings.HeadO
                                oArray(1) = CSettings.LeftSideO
                            End If

                        Case CSOrientation.RightSide
                        Case CSOrientation.RightStepHead
                        Case CSOrientation.Head
                            ConstType = ConstructionType.Miter
                            oArray(0) = CSettings.HeadO
                            oArray(1) = CSettings.HeadO
                    End Select
                ' A right step head first handles only a right side and a head. Here coinciding
                ' ends give the fixed Miter, and the RectHead setting applies otherwise.
                ' LapSillThrough is not listed, so that setting leaves {0, 0}.
                Case CSOrientation.RightStepHead
                    Select Case oCompSeg2.Orientation
                        Case CSOrientation.Sill
                        Case CSOrientation.LeftSide
                        Case CSOrientation.RightSide
                            If (oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY) Then
                                ConstType = ConstructionType.Miter
                                oArray(0) = CSettings.HeadO
                                oArray(1) = CSettings.RightSideO
                            Else
                                ConstType = CSettings.RectHead
                                Select Case ConstType
                                    Case ConstructionType.LapHeadThrough
                                        oArray(0) = CSettings.HeadO
                                        oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSideThrough
                                        oArray(0) = CSettings.HeadO
                                        oArray(1) = CSettings.RightSideO
                                    Case ConstructionType.Miter
                                        oArray(0) = CSettings.HeadO + CSettings.HeadT
                                        oArray(1) = CSettings.RightSideO + CSettings.RightSideT
                                End Select

                            End If
                        Case CSOrientation.LeftStepHead
                        Case CSOrientation.RightStepHead
                        ' Either step head followed by a head is a fixed Miter with HeadO on both
                        ' sides, matching the two-line result of the head-first order.
                        Case CSOrientation.Head
                            ConstType = ConstructionType.Miter
                            oArray(0) = CSettings.HeadO
                            oArray(1) = CSettings.HeadO
                    End Select
                ' An octagon head first is a Miter with HeadO + HeadT on both sides, whatever the
                ' second orientation is.
                Case CSOrientation.OctagonHead
                    ConstType = ConstructionType.Miter
                    oArray(0) = CSettings.HeadO + CSettings.HeadT
                    oArray(1) = CSettings.HeadO + CSettings.HeadT
                ' Any other first orientation leaves {0, 0} and ConstType at its default.
                Case Else
            End Select
        End If


        ' The last stage turns JoineryAngle and ConstType into cut angles on the segments. Which
        ' of the three branches runs depends only on the two segment types.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            '*************************
            '***Groove Code
            '*************************
            If ConstType = ConstructionType.Miter Then
                ' For a miter between two lines, each piece is cut at PI/2 − JoineryAngle/2. A
                ' right-angle joint (PI/2) gives PI/4, 45 degrees; 2PI/3 gives PI/6, 30 degrees.
                ' The same 1/32 point test as at the start decides whether the cuts go on the
                ' first segment's start and the second's end, or on the second's start and the
                ' first's end.
                If oCompSeg1.LineSeg.StartX + 1.0F / 32 > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 1.0F / 32 < oCompSeg2.LineSeg.EndX And _
                    oCompSeg1.LineSeg.StartY + 1.0F / 32 > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 1.0F / 32 < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = PI / 2 - JoineryAngle / 2
                    oCompSeg2.EndCutAngle = PI / 2 - JoineryAngle / 2
                Else
                    oCompSeg2.StartCutAngle = PI / 2 - JoineryAngle / 2
                    oCompSeg1.EndCutAngle = PI / 2 - JoineryAngle / 2
                End If
            Else 'Lap Through end cut angle
                ' Any non-miter type, including the default ConstType of an unassigned pair, gets
                ' |JoineryAngle − PI/2| on both pieces. At PI/2 this is 0, a square cut; at 2PI/3
                ' it is PI/6; at PI/3 the Abs turns −PI/6 into PI/6.
                If oCompSeg1.LineSeg.StartX + 1.0F / 32 > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 1.0F / 32 < oCompSeg2.LineSeg.EndX And _
                      oCompSeg1.LineSeg.StartY + 1.0F / 32 > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 1.0F / 32 < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = Abs(JoineryAngle - PI / 2)
                    oCompSeg2.EndCutAngle = Abs(JoineryAngle - PI / 2)
                Else
                    oCompSeg2.StartCutAngle = Abs(JoineryAngle - PI / 2)
                    oCompSeg1.EndCutAngle = Abs(JoineryAngle - PI / 2)
                End If
            End If

            'Steel Code
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Circle And oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
            ' For two arcs, the sign of the first segment's current StartCutAngle decides which
            ' end keeps its value. A non-negative start keeps it and zeroes EndCutAngle; a
            ' negative start is reset to 0 and EndCutAngle is left as it was. oCompSeg2 is not
            ' changed here.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = 0
            Else
                oCompSeg1.StartCutAngle = 0
            End If
        Else
            '*************************
            '***Brick Code
            '*************************
            Dim LineLength As Double
            ' sign becomes −1 when the line is reversed below and multiplies every first distance
            ' handed to GetConnectionLoc.
            Dim sign As Integer = 1
            Dim oSeg As LineSegment
            Dim oCompSeg As CompSegment
            ' Both points start at (0, 0). If no case below assigns them, LineLength is 0 and the
            ' angle falls back to 0.
            Dim p1, p2 As New Point
            Dim oRadSeg As RadiusSegment
            Dim oCompRadSeg As CompSegment

            'Setup
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                ' The line goes into oCompSeg and the arc into oCompRadSeg. The line is reversed
                ' exactly when it is not the segment named first by oCompSeg1First: when it is the
                ' first segment with oCompSeg1First False, or the second segment with
                ' oCompSeg1First True. Whether the caller's segment sees the reversal depends on
                ' whether CompSegment is a class or a structure.
                oCompSeg = oCompSeg1
                oCompRadSeg = oCompSeg2
                If oCompSeg1First = False Then
                    ' Both Seg and LineSeg are replaced, so every later read through LineSeg sees
                    ' the line with its start and end swapped.
                    oCompSeg.Seg = New LineSegment(oCompSeg.LineSeg.EndX, oCompSeg.LineSeg.EndY, oCompSeg.LineSeg.StartX, oCompSeg.LineSeg.StartY)
                    oCompSeg.LineSeg = oCompSeg.Seg
                    sign = -1
                End If
            Else
                oCompRadSeg = oCompSeg1
                oCompSeg = oCompSeg2
                If oCompSeg1First = True Then
                    oCompSeg.Seg = New LineSegment(oCompSeg.LineSeg.EndX, oCompSeg.LineSeg.EndY, oCompSeg.LineSeg.StartX, oCompSeg.LineSeg.StartY)
                    oCompSeg.LineSeg = oCompSeg.Seg
                    sign = -1
                End If
            End If
            oSeg = oCompSeg.LineSeg
            oRadSeg = oCompRadSeg.RadSeg
            'Find Top end cut
            Select Case oCompSeg.Orientation
                ' The two points depend on the line's own orientation and on ConstType. For a line
                ' oriented Head, the along-line distances come from SideO and SideT rather than
                ' the head fields. The second argument is a HeadO or HeadO + HeadT value in every
                ' call.
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide
                    Select Case ConstType
                        ' LapHeadThrough pairs the line's O and O + T with HeadO, and
                        ' LapSideThrough pairs the same two distances with HeadO + HeadT.
                        ' LapSillThrough places no points.
                        Case ConstructionType.LapHeadThrough
                            If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.LeftSideO, CSettings.HeadO)
                                p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.RightSideO, CSettings.HeadO)
                                p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.SideO, CSettings.HeadO)
                                p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If
                        Case ConstructionType.LapSideThrough
                            If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                            ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                            Else
                                p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                            End If
                        Case ConstructionType.LapSillThrough
                            'no overlap allowed
                        Case ConstructionType.Miter
                            'Trap
                            If JoineryAngle = PI Then
                                ' When JoineryAngle is exactly PI, with no tolerance, the points
                                ' are set to (0, 0) and (T, 0) using the member's T value, so the
                                ' later Acos(T / LineLength) is Acos(1) = 0. For example,
                                ' LeftSideT = 2 gives p2 = (2, 0), LineLength 2 and an angle of 0.
                                p1.X = 0
                                p1.Y = 0
                                If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                    p2.X = CSettings.LeftSideT
                                ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                    p2.X = CSettings.RightSideT
                                Else
                                    p2.X = CSettings.HeadT
                                End If
                                p2.Y = 0
                            Else
                                ' For other miter angles, p1 pairs the O + T sum with HeadO +
                                ' HeadT and p2 pairs the plain O value with HeadO, in the reverse
                                ' order from the lap cases.
                                If oCompSeg.Orientation = CSOrientation.LeftSide Then
                                    p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                                    p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.LeftSideO, CSettings.HeadO)
                                ElseIf oCompSeg.Orientation = CSOrientation.RightSide Then
                                    p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                                    p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.RightSideO, CSettings.HeadO)
                                Else
                                    p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                    p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.SideO, CSettings.HeadO)
                                End If
                            End If
                    End Select
                Case CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    ' For a line oriented as either step head, the points pair HeadO with HeadO
                    ' and HeadO + HeadT with HeadO + HeadT, whatever ConstType is.
                    p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.HeadO, CSettings.HeadO)
                    p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                ' For a sill line, LapSideThrough places no points, which leaves both at (0, 0)
                ' and the angle at 0.
                Case CSOrientation.Sill
                    Select Case ConstType
                        Case ConstructionType.LapHeadThrough
                            p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.SillO, CSettings.HeadO)
                            p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                            'no overlap allowed
                        Case ConstructionType.LapSillThrough
                            p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.SillO, CSettings.HeadO + CSettings.HeadT)
                            p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            p1 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                            p2 = GetConnectionLoc(oCompSeg, oCompRadSeg, sign * CSettings.SillO, CSettings.HeadO)
                    End Select
            End Select

            ' LineLength is the straight distance between the two points; p1 = (0, 0) and p2 = (3,
            ' 4) give 5.
            LineLength = Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
            'Find JoineryAngle

            If LineLength > 0 Then
                ' The angle is the one whose cosine is the line member's T value over LineLength.
                ' For example, LeftSideT = 1 and LineLength = 2 give Acos(0.5) = PI/3, about 60
                ' degrees, and equal values give 0. Math.Acos returns NaN when the ratio is above
                ' 1.
                Select Case oCompSeg.Orientation
                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                        JoineryAngle = Acos(CSettings.HeadT / LineLength)
                    Case CSOrientation.LeftSide
                        JoineryAngle = Acos(CSettings.LeftSideT / LineLength)
                    Case CSOrientation.RightSide
                        JoineryAngle = Acos(CSettings.RightSideT / LineLength)
                    Case CSOrientation.Sill
                        JoineryAngle = Acos(CSettings.SillT / LineLength)
                End Select
            Else
                ' A zero length, whether from a case that placed no points or from coinciding
                ' points, gives an angle of 0.
                JoineryAngle = 0
            End If
            ' As in the arc/arc branch, the sign of oCompSeg1's StartCutAngle chooses the end: a
            ' non-negative value writes the angle to EndCutAngle, and a negative one is replaced.
            ' This is done on oCompSeg1 even when the measured line is oCompSeg2.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = JoineryAngle
            Else
                oCompSeg1.StartCutAngle = JoineryAngle
            End If

        End If

        ' Only the array is returned; the cut angles reach the caller through the ByRef segments.
        Return oArray

    End Function

#End Region

End Class
