' Works out, for one joint between two bar segments of a grille, a two-element array of Single
' values taken from the component settings, and writes cut angles back onto the segments.
' GetSettings runs in three stages that share the local joint angle and construction type. First
' it derives a joint angle from where the two segments' ends meet. Then it picks a construction
' type and the pair of values from both bars' orientations, that angle and whether each bar is a
' line or an arc. Finally it turns the angle and construction type into StartCutAngle or
' EndCutAngle values, using GetConnectionLoc points and the oCompSeg1First flag when one bar is a
' line and the other an arc.
#Region "References"

Imports System.Math
Imports System.Windows
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowClassLibrary

#End Region

Partial Public Class GP2
    Inherits clsGrillePattern

#Region "Private Grille Pattern Functions"

    ''' <summary>
    ''' Gets the offsets and tiers for a joint between two bar segments.
    ''' </summary>
    ''' <param name="oCompSeg1">First bar segment component.</param>
    ''' <param name="oCompSeg2">Second bar segement component.</param>
    ''' <param name="CSettings">Component settings.</param>
    ''' <param name="oCompSeg1First">Boolean to determine which component should be considered the first.</param>
    ''' <returns>
    ''' 0 - Onside Offset.
    ''' 1 - Offside Offset.
    ''' </returns>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByRef CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()

        ' Construction type chosen from CSettings for the orientation pair and angle. It is read
        ' again after the selection, to choose between miter and lap cut angles. Branches that
        ' assign nothing, such as Sill - Sill or any pair with a None orientation, leave it at the
        ' enum's default value, and the later stages see that value.
        Dim oConnection As ConstructionType
        ' Joint angle in radians used by the selection. It stays 0 when both bars are arcs,
        ' because only the line branch below sets it. In the line-to-arc stage it is overwritten
        ' and reused to carry the computed cut angle.
        Dim dSegAngle As Double
        Dim dEndX As Double, dEndY As Double
        ' Two-element result (indices 0 and 1). Element 0 holds the value for oCompSeg1 and
        ' element 1 the value for oCompSeg2 in every rule below. Both start at 0, and that is what
        ' the caller gets for any orientation pair or construction type that has no assignment.
        Dim oCompSettings(1) As Single

        'Check if the first segment or second segment is a line.
        If oCompSeg1.Seg.SegmentType = 0 Or oCompSeg2.Seg.SegmentType = 0 Then 'If First or Second Bar is an Line Segment
            ' Start point of oCompSeg1 and end point of oCompSeg2. Whether these two points
            ' coincide decides which of oCompSeg1's joinery angles describes this joint.
            Dim dStartX As Double, dStartY As Double

            'Generic checks for joinery angle.
            If oCompSeg1.Seg.SegmentType = 0 Then
                dStartX = oCompSeg1.LineSeg.StartX : dStartY = oCompSeg1.LineSeg.StartY
            Else
                ' For an arc the point is taken at StartAngle plus EndAngle around the center: X =
                ' CenterX + Radius·cos, Y = CenterY + Radius·sin. For example, center (0, 0),
                ' radius 10 and angles 0 and Pi/2 give the point (0, 10).
                dSegAngle = CType(oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle, Double)
                dStartX = oCompSeg1.RadSeg.CenterX + (oCompSeg1.RadSeg.Radius * Cos(dSegAngle))
                dStartY = oCompSeg1.RadSeg.CenterY + (oCompSeg1.RadSeg.Radius * Sin(dSegAngle))
            End If

            If oCompSeg2.Seg.SegmentType = 0 Then
                dEndX = oCompSeg2.LineSeg.EndX : dEndY = oCompSeg2.LineSeg.EndY
            Else
                ' The arc end of oCompSeg2 is placed at StartAngle alone, not at the sum used for
                ' oCompSeg1 above.
                dSegAngle = CType(oCompSeg2.RadSeg.StartAngle, Double)
                dEndX = oCompSeg2.RadSeg.CenterX + (oCompSeg2.RadSeg.Radius * Cos(dSegAngle))
                dEndY = oCompSeg2.RadSeg.CenterY + (oCompSeg2.RadSeg.Radius * Sin(dSegAngle))
            End If

            ' The points coincide when both X and Y differ by less than 0.03125. The box is open,
            ' so a difference of exactly 0.03125 fails. When they coincide, oCompSeg1's start
            ' meets oCompSeg2's end and JoineryStartAngle applies; otherwise JoineryEndAngle is
            ' taken. Example: start (10, 5) and end (10.02, 5) coincide.
            If (((dStartX + 0.03125 > dEndX) And (dStartX - 0.03125 < dEndX) And (dStartY + 0.03125 > dEndY) And (dStartY - 0.03125 < dEndY))) Then dSegAngle = oCompSeg1.JoineryStartAngle Else : dSegAngle = oCompSeg1.JoineryEndAngle

        ElseIf oCompSeg1.Seg.SegmentType <> 0 AndAlso oCompSeg2.Seg.SegmentType = 0 Then 'if first bar is an arc and second bar is a line

        End If

        'Generic no joineries check.
        If oCompSeg1.Orientation = CSOrientation.None Or oCompSeg2.Orientation = CSOrientation.None Then
            ' When either bar has no orientation, both values are SillO whatever the bars' kinds.
            ' No construction type is chosen, so the cut-angle stage below runs with oConnection
            ' at its default.
            oCompSettings(0) = CSettings.SillO : oCompSettings(1) = CSettings.SillO
        Else

            'GP2 condition checks.
            Select Case oCompSeg1.Orientation 'Look for first bar element.
                ' Sill as the first bar: the second bar's orientation picks the rule. Sill - Sill,
                ' LeftStepHead and RightStepHead assign nothing and return zeros.
                Case CSOrientation.Sill
                    Select Case oCompSeg2.Orientation 'Look for second bar element.
                        Case CSOrientation.Sill 'Sill - Sill

                        Case CSOrientation.RightSide, CSOrientation.LeftSide 'Sill - Side
                            ' Square test: the joint angle must lie strictly within 0.03125 rad of
                            ' Pi/2, which is about 1.5396 to 1.6021. For example, 1.56 is square,
                            ' 1.70 takes the greater-side branch and 1.40 takes the smaller-side
                            ' branch.
                            If ((dSegAngle + 0.03125 > Pi / 2) And (dSegAngle - 0.03125 < Pi / 2)) Then 'joinery angle = square
                                ' SillO is assigned before the construction type is examined, so
                                ' element 0 is SillO for every square sill joint. LapHeadThrough,
                                ' or a type with no case, then leaves element 1 at 0.
                                oConnection = CSettings.RectSill : oCompSettings(0) = CSettings.SillO
                                Select Case oConnection
                                    Case ConstructionType.LapSideThrough
                                        ' The side value comes from RightSide unless the second
                                        ' bar is LeftSide. This case matches only LeftSide or
                                        ' RightSide, so the two choices cover every bar that
                                        ' reaches it. LapSideThrough takes only the side O value,
                                        ' while Miter and LapSillThrough add its T.
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO Else : oCompSettings(1) = CSettings.LeftSideO
                                    Case ConstructionType.Miter
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT

                                    Case ConstructionType.LapSillThrough
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT

                                    Case ConstructionType.LapHeadThrough

                                End Select
                            ElseIf dSegAngle > Pi / 2 Then 'joinery angle = greaterSide.
                                ' Above square, PolyParaSill decides. Unlike the square branch,
                                ' element 0 depends on the type: SillO for the two laps, SillO
                                ' plus SillT for a miter.
                                oConnection = CSettings.PolyParaSill
                                Select Case oConnection
                                    Case ConstructionType.LapSideThrough
                                        oCompSettings(0) = CSettings.SillO
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO Else : oCompSettings(1) = CSettings.LeftSideO

                                    Case ConstructionType.LapSillThrough
                                        oCompSettings(0) = CSettings.SillO
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT

                                    Case ConstructionType.Miter
                                        oCompSettings(0) = CSettings.SillO + CSettings.SillT
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT

                                    Case ConstructionType.LapHeadThrough

                                End Select
                            Else 'joinery angle = smaller side.
                                ' Below square, PolyPointSill decides. Every handled type gives
                                ' element 0 as SillO plus SillT, and only LapSideThrough leaves
                                ' the side value without its T.
                                oConnection = CSettings.PolyPointSill

                                Select Case oConnection
                                    Case ConstructionType.LapSideThrough
                                        oCompSettings(0) = CSettings.SillO + CSettings.SillT
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO Else : oCompSettings(1) = CSettings.LeftSideO

                                    Case ConstructionType.LapSillThrough
                                        oCompSettings(0) = CSettings.SillO + CSettings.SillT
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT

                                    Case ConstructionType.Miter
                                        oCompSettings(0) = CSettings.SillO + CSettings.SillT
                                        If Not (oCompSeg2.Orientation = CSOrientation.LeftSide) Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                End Select
                            End If
                        ' Sill followed by either step head is a listed pair with no rule, so both
                        ' values stay 0.
                        Case CSOrientation.LeftStepHead
                        Case CSOrientation.RightStepHead
                        Case CSOrientation.Head 'Sill - Head
                            ' Sill - Head picks PolyPointSill only when both bars are lines, else
                            ' RadEyeSill; the joint angle is not consulted. LapSideThrough has no
                            ' case here and returns zeros.
                            If oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0 Then
                                oConnection = CSettings.PolyPointSill
                            Else
                                oConnection = CSettings.RadEyeSill
                            End If
                            Select Case oConnection
                                Case ConstructionType.LapHeadThrough
                                    oCompSettings(0) = CSettings.SillO + CSettings.SillT
                                    oCompSettings(1) = CSettings.HeadO
                                Case ConstructionType.LapSillThrough
                                    oCompSettings(0) = CSettings.SillO + CSettings.SillT
                                    oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    oCompSettings(0) = CSettings.SillO + CSettings.SillT
                                    oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                            End Select

                    End Select

                ' Side as the first bar puts the side value in element 0 and the sill or head
                ' value in element 1. An If on LeftSide picks left values; anything else reaching
                ' here is RightSide and picks right values.
                Case CSOrientation.LeftSide, CSOrientation.RightSide
                    Select Case oCompSeg2.Orientation 'Look for second bar element.
                        Case CSOrientation.Sill 'Side - Sill
                            ' Square and above-square Side - Sill joints give the same values for
                            ' each type and differ only in which setting (RectSill or
                            ' PolyParaSill) supplies the type. LapSideThrough gives the sill its
                            ' T, LapSillThrough gives the side its T, and a miter gives both.
                            If ((dSegAngle + 0.03125 > Pi / 2) And (dSegAngle - 0.03125 < Pi / 2)) Then 'joinery angle = square
                                oConnection = CSettings.RectSill
                                Select Case oConnection
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                        oCompSettings(1) = CSettings.SillO + CSettings.SillT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.SillO + CSettings.SillT

                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.SillO
                                    Case ConstructionType.LapHeadThrough

                                End Select
                            ElseIf dSegAngle > Pi / 2 Then 'joinery angle = greaterSide.
                                oConnection = CSettings.PolyParaSill
                                Select Case oConnection
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                        oCompSettings(1) = CSettings.SillO + CSettings.SillT

                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.SillO

                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.SillO + CSettings.SillT

                                    Case ConstructionType.LapHeadThrough

                                End Select
                            Else 'joinery angle = smaller side.
                                ' Below square, all three handled types give the side its T. Only
                                ' LapSillThrough leaves the sill at SillO.
                                oConnection = CSettings.PolyPointSill
                                Select Case oConnection
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.SillO + CSettings.SillT

                                    Case ConstructionType.LapSillThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.SillO

                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.SillO + CSettings.SillT
                                End Select
                            End If

                        ' Side - Side assigns nothing, so both values stay 0 and oConnection keeps
                        ' its default.
                        Case CSOrientation.RightSide, CSOrientation.LeftSide 'side - side

                        Case CSOrientation.LeftStepHead 'first bar is side, second bar is left step head
                            'Generic check for overlaping points.
                            If ((oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY)) Then
                                ' The miter set here is what the cut-angle stage sees; with two
                                ' lines it selects the half-angle miter cut.
                                oConnection = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                oCompSettings(1) = CSettings.HeadO
                            Else
                                ' Ends that do not coincide use RectHead. LapHeadThrough keeps O
                                ' values on both bars, LapSideThrough adds T to the side only, and
                                ' a miter adds T to both.
                                oConnection = CSettings.RectHead
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                        oCompSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If

                        ' The right step head reverses the left step head's rule. Coinciding ends
                        ' use the RectHead table, and ends that do not coincide get a fixed miter
                        ' with O values only.
                        Case CSOrientation.RightStepHead 'first bar is side, second bar is right step head
                            'Generic check for overlaping points.
                            If ((oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY)) Then
                                ' In this RectHead table every handled type gives the side its T.
                                ' The head gets its T for LapSideThrough and Miter.
                                oConnection = CSettings.RectHead
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            Else
                                oConnection = ConstructionType.Miter
                                If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                oCompSettings(1) = CSettings.HeadO
                            End If
                        Case CSOrientation.Head 'Side - Head
                            ' Side - Head counts as square only when both bars are lines. A joint
                            ' involving an arc falls to the angle comparisons even at exactly
                            ' Pi/2.
                            If ((dSegAngle + 0.03125 > Pi / 2) And (dSegAngle - 0.03125 < Pi / 2) And oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0) Then
                                oConnection = CSettings.RectHead
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                        oCompSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                        'do nothing
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            ElseIf dSegAngle > Pi / 2 Then 'side s. <-always story pole side of head
                                ' Above square, RadExtEyeSide applies when either bar is an arc,
                                ' and PolyTrapSSide applies when both are lines.
                                If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then
                                    oConnection = CSettings.RadExtEyeSide
                                Else
                                    oConnection = CSettings.PolyTrapSSide
                                End If
                                ' The arc tests are grouped, so this reads as: either bar is
                                ' an arc and the angle is within 1/32 rad of Pi. Other arc
                                ' joints above square use the table below.
                                If (oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes)) And dSegAngle + 0.03125 > Pi And dSegAngle - 0.03125 < Pi Then
                                    oConnection = ConstructionType.Miter
                                    Dim dSideT As Single
                                    ' The side total falls back to SideO plus SideT when the
                                    ' matching left or right total is exactly 0. For a RightSide
                                    ' bar with RightSideO 0.5 and RightSideT 1, dSideT is 1.5.
                                    If (oCompSeg1.Orientation = CSOrientation.LeftSide And Not ((CSettings.LeftSideO + CSettings.LeftSideT) = 0)) Then
                                        dSideT = (CSettings.LeftSideO + CSettings.LeftSideT)
                                    ElseIf (oCompSeg1.Orientation = CSOrientation.RightSide And Not ((CSettings.RightSideO + CSettings.RightSideT) = 0)) Then
                                        dSideT = (CSettings.RightSideO + CSettings.RightSideT)
                                    Else
                                        dSideT = (CSettings.SideO + CSettings.SideT)
                                    End If
                                    ' Element 1 is the head total here, and element 0 takes the
                                    ' smaller of the side and head totals. With a head total of 2
                                    ' and dSideT 1.5 the result is (1.5, 2); with a head total of
                                    ' 1 it is (1, 1). Equal totals take the Else branch and give
                                    ' the head total twice.
                                    If (CSettings.HeadO + CSettings.HeadT) > dSideT Then
                                        oCompSettings(0) = dSideT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Else
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End If

                                Else
                                    ' In this table only the miter gives the side its T, and both
                                    ' laps use the side O value. Only LapSideThrough and Miter
                                    ' give the head its T. LapSillThrough yields zeros.
                                    Select Case oConnection
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                            oCompSettings(1) = CSettings.HeadO
                                        Case ConstructionType.LapSideThrough
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO Else : oCompSettings(0) = CSettings.RightSideO
                                            oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                            'do nothing
                                        Case ConstructionType.Miter
                                            If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                            oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If

                            Else 'side is less than square.
                                ' Below square, RadQEyeTSide or PolyTrapTSide is chosen by the
                                ' same arc test. Every handled type gives the side its T here,
                                ' whereas in the above-square table the laps use the side O alone.
                                If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then
                                    oConnection = CSettings.RadQEyeTSide
                                Else
                                    oConnection = CSettings.PolyTrapTSide
                                End If
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                        'do nothing
                                    Case ConstructionType.Miter
                                        If oCompSeg1.Orientation = CSOrientation.LeftSide Then oCompSettings(0) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(0) = CSettings.RightSideO + CSettings.RightSideT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                    End Select
                Case CSOrientation.Head
                    Select Case oCompSeg2.Orientation 'Look for second bar element.
                        ' Head - Sill picks RadEyeSill whenever either bar is an arc, before the
                        ' square test, so the angle matters only for two lines: RectSill when
                        ' square, PolyPointSill otherwise. Element 0 is the head total for all
                        ' four types, and LapHeadThrough and LapSideThrough give identical pairs.
                        Case CSOrientation.Sill 'Head - Sill
                            If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then
                                oConnection = CSettings.RadEyeSill
                            ElseIf ((dSegAngle + 0.03125 > Pi / 2) And (dSegAngle - 0.03125 < Pi / 2)) Then
                                oConnection = CSettings.RectSill
                            Else
                                oConnection = CSettings.PolyPointSill
                            End If

                            Select Case oConnection
                                Case ConstructionType.LapHeadThrough
                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    oCompSettings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSideThrough
                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    oCompSettings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    oCompSettings(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    oCompSettings(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        Case CSOrientation.RightSide, CSOrientation.LeftSide 'Head - side
                            ' In this square table the head takes its T only for a miter. The side
                            ' takes its T for LapHeadThrough and Miter, and keeps O alone for
                            ' LapSideThrough.
                            If ((dSegAngle + 0.03125 > Pi / 2) And (dSegAngle - 0.03125 < Pi / 2) And oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0) Then
                                oConnection = CSettings.RectHead
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        oCompSettings(0) = CSettings.HeadO
                                        ' VB gives comparison higher precedence than Not, so Not x
                                        ' = LeftSide reads as Not (x = LeftSide), the same test as
                                        ' the parenthesised form in Sill - Side.
                                        If Not oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        oCompSettings(0) = CSettings.HeadO
                                        If Not oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.RightSideO Else : oCompSettings(1) = CSettings.LeftSideO

                                    Case ConstructionType.LapSillThrough
                                        'do nothing
                                    Case ConstructionType.Miter
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If Not oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT Else : oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                End Select
                            ElseIf dSegAngle > Pi / 2 Then 'side s. <-always story pole side of head.
                                If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then
                                    oConnection = CSettings.RadExtEyeSide
                                Else
                                    oConnection = CSettings.PolyTrapSSide
                                End If

                                ' For an arc joint, both laps give the head its T, unlike the line
                                ' table below, where the laps use HeadO alone.
                                If (oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes)) Then '< changes made for mitered room... needed a lap but with a mitered arc. I refer to this as a clipped lap
                                    Select Case oConnection
                                        Case ConstructionType.LapHeadThrough
                                            oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        Case ConstructionType.LapSideThrough
                                            oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO Else : oCompSettings(1) = CSettings.RightSideO
                                        Case ConstructionType.LapSillThrough
                                            'do nothing
                                        Case ConstructionType.Miter
                                            Dim dSideT As Single
                                            ' The side total is taken from whichever bar is
                                            ' LeftSide or RightSide, falling back to SideO plus
                                            ' SideT when that total is 0. Element 0 is the head
                                            ' total and element 1 the side total, with no
                                            ' comparison between them as in the Side - Head miter.
                                            If ((oCompSeg1.Orientation = CSOrientation.LeftSide Or oCompSeg2.Orientation = CSOrientation.LeftSide) And Not ((CSettings.LeftSideO + CSettings.LeftSideT) = 0)) Then
                                                dSideT = (CSettings.LeftSideO + CSettings.LeftSideT)
                                            ElseIf ((oCompSeg1.Orientation = CSOrientation.RightSide Or oCompSeg2.Orientation = CSOrientation.RightSide) And Not ((CSettings.RightSideO + CSettings.RightSideT) = 0)) Then
                                                dSideT = (CSettings.RightSideO + CSettings.RightSideT)
                                            Else
                                                dSideT = (CSettings.SideO + CSettings.SideT)
                                            End If
                                            oCompSettings(1) = dSideT
                                            oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                    ' An angle of exactly Pi replaces whatever the table chose
                                    ' with a miter that uses the head total twice. No 0.03125
                                    ' tolerance applies here, unlike the Side - Head check, so
                                    ' 3.13 keeps the table result.
                                    If dSegAngle = Pi Then
                                        oConnection = ConstructionType.Miter
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End If

                                Else
                                    Select Case oConnection
                                        Case ConstructionType.LapHeadThrough
                                            oCompSettings(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                        Case ConstructionType.LapSideThrough
                                            oCompSettings(0) = CSettings.HeadO
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO Else : oCompSettings(1) = CSettings.RightSideO
                                        Case ConstructionType.LapSillThrough
                                            'do nothing
                                        Case ConstructionType.Miter
                                            oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                    End Select
                                End If
                            Else 'side is less than square.
                                ' Below square every handled type gives the head its T. The side
                                ' also gets its T, except for LapSideThrough.
                                If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then
                                    oConnection = CSettings.RadQEyeTSide
                                Else
                                    oConnection = CSettings.PolyTrapTSide
                                End If
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSideThrough
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO Else : oCompSettings(1) = CSettings.RightSideO
                                    Case ConstructionType.LapSillThrough
                                        'do nothing
                                    Case ConstructionType.Miter
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        If oCompSeg2.Orientation = CSOrientation.LeftSide Then oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT Else : oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                End Select
                            End If
                        ' Head to either step head is always a miter. If either bar is an arc,
                        ' both get the head total; two lines get HeadO alone.
                        Case CSOrientation.LeftStepHead 'Head - left step head
                            oConnection = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then
                                oCompSettings(0) = CSettings.HeadO + CSettings.HeadT : oCompSettings(1) = CSettings.HeadO + CSettings.HeadT

                            Else
                                oCompSettings(0) = CSettings.HeadO : oCompSettings(1) = CSettings.HeadO

                            End If
                        Case CSOrientation.RightStepHead 'Head - right step head
                            oConnection = ConstructionType.Miter
                            If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then
                                oCompSettings(0) = CSettings.HeadO + CSettings.HeadT : oCompSettings(1) = CSettings.HeadO + CSettings.HeadT

                            Else
                                oCompSettings(0) = CSettings.HeadO : oCompSettings(1) = CSettings.HeadO

                            End If
                        Case CSOrientation.Head

                            ' Two arcs count as continuous when one's StartAngle equals the
                            ' other's StartAngle plus EndAngle, compared exactly. Such a pair gets
                            ' the head total twice without any construction type being chosen.
                            If oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) And oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then 'if both sides are arcs
                                If oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then
                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    ' Otherwise RadGothicHead decides. For LapHeadThrough, a
                                    ' larger center X on oCompSeg1 gives the head total to both
                                    ' bars, while an equal or smaller one drops element 1 to
                                    ' HeadO. Other lap types leave zeros.
                                    oConnection = CSettings.RadGothicHead
                                    Select Case oConnection
                                        Case ConstructionType.LapHeadThrough
                                            If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                                oCompSettings(0) = CSettings.HeadO + CSettings.HeadT : oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                oCompSettings(0) = CSettings.HeadO + CSettings.HeadT : oCompSettings(1) = CSettings.HeadO
                                            End If
                                        Case ConstructionType.Miter
                                            oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            ElseIf oCompSeg1.Seg.SegmentType = CType(1, SegmentTypes) Or oCompSeg2.Seg.SegmentType = CType(1, SegmentTypes) Then 'only one side is an arc
                                ' With exactly one arc the head total is used at both ends, and no
                                ' construction type is chosen.
                                oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                ' A horizontal line (equal start and end Y, compared exactly) on
                                ' either bar selects PolyClipHead. The values are the head total
                                ' twice whatever that type is; the type matters only to the later
                                ' miter-or-lap cut choice.
                                If oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then 'If present, use clip head
                                    oConnection = CSettings.PolyClipHead
                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                    oCompSettings(1) = CSettings.HeadO + CSettings.HeadT

                                Else
                                    oConnection = CSettings.PolyPointHead

                                    Select Case oConnection
                                        Case ConstructionType.LapHeadThrough
                                            ' If oCompSeg1 starts left of oCompSeg2, its
                                            ' JoineryEndAngle is compared with Pi/2; otherwise its
                                            ' JoineryStartAngle is. Below Pi/2, oCompSeg1 gets the
                                            ' head total; at or above it, HeadO. Example: StartX 0
                                            ' versus 5 with JoineryEndAngle 1.2 gives the head
                                            ' total twice.
                                            If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                                If oCompSeg1.JoineryEndAngle < Pi / 2 Then
                                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                                    oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                                Else
                                                    oCompSettings(0) = CSettings.HeadO
                                                    oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                                End If
                                            Else
                                                If oCompSeg1.JoineryStartAngle < Pi / 2 Then
                                                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                                    oCompSettings(1) = CSettings.HeadO
                                                Else
                                                    oCompSettings(0) = CSettings.HeadO
                                                    oCompSettings(1) = CSettings.HeadO
                                                End If
                                            End If
                                        Case ConstructionType.LapSideThrough
                                            'Do Nothing
                                        Case ConstructionType.LapSillThrough
                                            'Do Nothing
                                        Case ConstructionType.Miter
                                            oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                            oCompSettings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If

                            End If

                    End Select

                ' Left step head first: only LeftSide and Head have rules, and the other listed
                ' orientations leave zeros.
                Case CSOrientation.LeftStepHead 'First bar element is left step head
                    Select Case oCompSeg2.Orientation 'Look for a second bar element.
                        Case CSOrientation.Sill
                            'do nothing
                        Case CSOrientation.LeftSide 'Left step head - Left side
                            'Generic check for overlaping points.
                            If ((oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY)) Then
                                oConnection = CSettings.RectHead
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        ' In this table LapHeadThrough gives only the side its T,
                                        ' LapSideThrough gives only the head its T, and a miter
                                        ' gives both.
                                        oCompSettings(0) = CSettings.HeadO
                                        oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                    Case ConstructionType.LapSideThrough
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        oCompSettings(1) = CSettings.LeftSideO
                                    Case ConstructionType.LapSillThrough
                                        'do nothing
                                    Case ConstructionType.Miter
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        oCompSettings(1) = CSettings.LeftSideO + CSettings.LeftSideT
                                End Select
                            Else
                                oConnection = ConstructionType.Miter
                                oCompSettings(0) = CSettings.HeadO
                                oCompSettings(1) = CSettings.LeftSideO
                            End If
                        Case CSOrientation.RightSide
                            'do nothing
                        Case CSOrientation.LeftStepHead
                            'do nothing
                        Case CSOrientation.RightStepHead
                            'do nothing
                        Case CSOrientation.Head 'Left step head- Head
                            ' Step head to head is a miter with HeadO alone on both bars, whether
                            ' the bars are lines or arcs.
                            oConnection = ConstructionType.Miter
                            oCompSettings(0) = CSettings.HeadO : oCompSettings(1) = CSettings.HeadO

                    End Select

                ' Right step head first mirrors the left step head: only RightSide and Head have
                ' rules, and here the coincidence test picks the fixed miter rather than the
                ' table.
                Case CSOrientation.RightStepHead 'First bar element is right step head
                    Select Case oCompSeg2.Orientation 'Look for second bar element.
                        Case CSOrientation.Sill
                            'do nothing
                        Case CSOrientation.LeftSide
                            'do nothing
                        Case CSOrientation.RightSide 'Right Step head - Right side
                            'Generic check for overlaping points.
                            If ((oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX) And (oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY)) Then
                                oConnection = ConstructionType.Miter
                                oCompSettings(0) = CSettings.HeadO
                                oCompSettings(1) = CSettings.RightSideO
                            Else
                                oConnection = CSettings.RectHead
                                Select Case oConnection
                                    Case ConstructionType.LapHeadThrough
                                        ' LapHeadThrough gives the side its T, LapSideThrough
                                        ' keeps O values on both bars, and a miter gives both
                                        ' their T.
                                        oCompSettings(0) = CSettings.HeadO
                                        oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSideThrough
                                        oCompSettings(0) = CSettings.HeadO
                                        oCompSettings(1) = CSettings.RightSideO
                                    Case ConstructionType.Miter
                                        oCompSettings(0) = CSettings.HeadO + CSettings.HeadT
                                        oCompSettings(1) = CSettings.RightSideO + CSettings.RightSideT
                                    Case ConstructionType.LapSillThrough
                                        'Do nothing
                                End Select
                            End If
                        Case CSOrientation.LeftStepHead
                            'do nothing
                        Case CSOrientation.RightStepHead
                            'do nothing
                        Case CSOrientation.Head 'Right step head - Head
                            oConnection = ConstructionType.Miter
                            oCompSettings(0) = CSettings.HeadO : oCompSettings(1) = CSettings.HeadO

                    End Select

                ' An octagon head as the first bar is always a miter with the head total at both
                ' ends, whatever the second bar is.
                Case CSOrientation.OctagonHead
                    oConnection = ConstructionType.Miter
                    oCompSettings(0) = CSettings.HeadO + CSettings.HeadT : oCompSettings(1) = CSettings.HeadO + CSettings.HeadT

            End Select
        End If

        'This code is to make sure mitered joints meet precisely, not to be mixed up with the miter cuts.
        If oCompSeg1.Seg.SegmentType = 0 And oCompSeg2.Seg.SegmentType = 0 Then
            ' For a miter each bar is cut at Pi/2 minus half the joint angle. A square joint
            ' (Pi/2) gives Pi/4 on both bars, and a joint of 2.0 rad gives about 0.571.
            If oConnection = ConstructionType.Miter Then
                ' The same 0.03125 open-box test picks which ends receive the cut: oCompSeg1's
                ' start and oCompSeg2's end when they coincide, otherwise oCompSeg2's start and
                ' oCompSeg1's end. The parameters are ByRef, so the caller's segments carry these
                ' angles.
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = ((Pi / 2) - (dSegAngle / 2))
                    oCompSeg2.EndCutAngle = ((Pi / 2) - (dSegAngle / 2))
                Else
                    oCompSeg2.StartCutAngle = ((Pi / 2) - (dSegAngle / 2))
                    oCompSeg1.EndCutAngle = ((Pi / 2) - (dSegAngle / 2))
                End If
            Else
                ' Other construction types are cut by the joint's distance from square: 2.0 rad
                ' gives |2.0 - 1.5708| ≈ 0.429, and a square joint gives about 0. This branch also
                ' runs when oConnection was never set, for example for a pair with a None
                ' orientation.
                If oCompSeg1.LineSeg.StartX + 0.03125F > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 0.03125F < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 0.03125F > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 0.03125F < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = Abs((dSegAngle - (Pi / 2)))
                    oCompSeg2.EndCutAngle = Abs((dSegAngle - (Pi / 2)))
                Else
                    oCompSeg2.StartCutAngle = Abs((dSegAngle - (Pi / 2)))
                    oCompSeg1.EndCutAngle = Abs((dSegAngle - (Pi / 2)))
                End If
            End If

        ElseIf oCompSeg1.Seg.SegmentType = 1 And oCompSeg2.Seg.SegmentType = 1 Then
            ' With two arcs no angle is computed. The cut on oCompSeg1 is zeroed on the end side
            ' when its StartCutAngle is non-negative, and on the start side when it is negative;
            ' oCompSeg2 is not touched.
            If oCompSeg1.StartCutAngle >= 0 Then
                oCompSeg1.EndCutAngle = 0
            Else
                oCompSeg1.StartCutAngle = 0
            End If


        Else
            'Variables needed when one bar is an arc and the other bar is a line.
            Dim oStayLine As LineSegment
            Dim bar2 As RadiusSegment
            Dim pntSillConLoc As New Point
            Dim pntHeadConLoc As New Point
            Dim dCompSign As Integer = 1
            Dim oShiftSeg As CompSegment
            Dim oStaySeg As CompSegment
            ' The line becomes the stay segment and the arc the shift segment, whichever parameter
            ' each came in.
            If oCompSeg1.Seg.SegmentType = 0 Then
                oStaySeg = oCompSeg1
                oShiftSeg = oCompSeg2
                ' The line is reversed, and the offsets negated through dCompSign, when its
                ' position does not match oCompSeg1First: a line passed first with the flag False,
                ' or a line passed second with the flag True (the default). So a default call with
                ' an arc first reverses the line.
                If Not (oCompSeg1First) Then
                    ' The reversed line is built from swapped end points and written to both Seg
                    ' and LineSeg so the two agree. GetConnectionLoc then receives the reversed
                    ' direction.
                    oStaySeg.Seg = New LineSegment(oStaySeg.LineSeg.EndX, oStaySeg.LineSeg.EndY, oStaySeg.LineSeg.StartX, oStaySeg.LineSeg.StartY)
                    oStaySeg.LineSeg = oStaySeg.Seg
                    dCompSign = -1
                End If
            Else
                oShiftSeg = oCompSeg1
                oStaySeg = oCompSeg2
                If (oCompSeg1First) Then
                    oStaySeg.Seg = New LineSegment(oStaySeg.LineSeg.EndX, oStaySeg.LineSeg.EndY, oStaySeg.LineSeg.StartX, oStaySeg.LineSeg.StartY)
                    oStaySeg.LineSeg = oStaySeg.Seg
                    dCompSign = -1
                End If
            End If
            oStayLine = oStaySeg.LineSeg
            bar2 = oShiftSeg.RadSeg
            ' The two points depend on the line's orientation and on oConnection. Each
            ' GetConnectionLoc call takes a signed line offset and a head value, and the two calls
            ' differ by adding a T value to one or both arguments.
            Select Case oStaySeg.Orientation
                Case CSOrientation.LeftSide, CSOrientation.Head, CSOrientation.RightSide

                    Select Case oConnection
                        Case ConstructionType.LapHeadThrough
                            If oStaySeg.Orientation = CSOrientation.LeftSide Then
                                ' For LapHeadThrough the two points differ only in the side offset
                                ' (O versus O plus T), both with HeadO. A Head line takes the Else
                                ' branch and uses SideO and SideT.
                                pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * CSettings.LeftSideO, CSettings.HeadO)
                                pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO)
                            ElseIf oStaySeg.Orientation = CSOrientation.RightSide Then
                                pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * CSettings.RightSideO, CSettings.HeadO)
                                pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO)
                            Else
                                pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * CSettings.SideO, CSettings.HeadO)
                                pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                            End If
                        ' LapSideThrough uses the same side offsets but passes the head total
                        ' instead of HeadO.
                        Case ConstructionType.LapSideThrough
                            If oStaySeg.Orientation = CSOrientation.LeftSide Then
                                pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * CSettings.LeftSideO, CSettings.HeadO + CSettings.HeadT)
                                pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                            ElseIf oStaySeg.Orientation = CSOrientation.RightSide Then
                                pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * CSettings.RightSideO, CSettings.HeadO + CSettings.HeadT)
                                pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                            Else
                                pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                                pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                            End If
                        ' LapSillThrough leaves both points at the origin from New Point, so the
                        ' distance is 0 and the cut angle becomes 0.
                        Case ConstructionType.LapSillThrough
                            'Do Nothing
                        Case ConstructionType.Miter
                            ' This is an exact comparison, so only an angle of exactly Pi
                            ' takes this path. The two points lie T apart along X. For a left
                            ' or right side bar, the distance then equals that side's T, and
                            ' Acos(1) below gives a cut angle of 0. For a head bar, X is HeadT,
                            ' matching the Acos below.
                            If dSegAngle = Pi Then
                                pntSillConLoc.X = 0
                                pntSillConLoc.Y = 0
                                If oStaySeg.Orientation = CSOrientation.LeftSide Then
                                    pntHeadConLoc.X = CSettings.LeftSideT
                                ElseIf oStaySeg.Orientation = CSOrientation.RightSide Then
                                    pntHeadConLoc.X = CSettings.RightSideT
                                Else
                                    pntHeadConLoc.X = CSettings.HeadT
                                End If
                                pntHeadConLoc.Y = 0
                            Else
                                ' For a miter away from Pi the points differ in both arguments:
                                ' the first takes the side total and the head total, the second
                                ' the side O and HeadO.
                                If oStaySeg.Orientation = CSOrientation.LeftSide Then
                                    pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.LeftSideO + CSettings.LeftSideT), CSettings.HeadO + CSettings.HeadT)
                                    pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.LeftSideO), CSettings.HeadO)
                                ElseIf oStaySeg.Orientation = CSOrientation.RightSide Then
                                    pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.RightSideO + CSettings.RightSideT), CSettings.HeadO + CSettings.HeadT)
                                    pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.RightSideO), CSettings.HeadO)
                                Else
                                    pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                    pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, dCompSign * (CSettings.SideO), CSettings.HeadO)
                                End If
                            End If
                    End Select
                Case CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    ' A step-head line uses head values for both offsets, whatever oConnection is.
                    pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * (CSettings.HeadO)), CSettings.HeadO)
                    pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * (CSettings.HeadO + CSettings.HeadT)), CSettings.HeadO + CSettings.HeadT)
                Case CSOrientation.Sill

                    ' For a sill line, LapSideThrough sets no points, and like LapSillThrough
                    ' above it yields a cut angle of 0 through the zero distance.
                    Select Case oConnection
                        Case ConstructionType.LapHeadThrough
                            pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * CSettings.SillO), CSettings.HeadO)
                            pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * (CSettings.SillO + CSettings.SillT)), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough

                        Case ConstructionType.LapSillThrough
                            pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * CSettings.SillO), CSettings.HeadO + CSettings.HeadT)
                            pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * (CSettings.SillO + CSettings.SillT)), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            pntSillConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * (CSettings.SillO + CSettings.SillT)), CSettings.HeadO + CSettings.HeadT)
                            pntHeadConLoc = GetConnectionLoc(oStaySeg, oShiftSeg, (dCompSign * (CSettings.SillO)), CSettings.HeadO)

                    End Select
            End Select
            ' Straight-line distance between the two points, sqrt(dx² + dy²); for example, (0, 0)
            ' and (3, 4) give 5.
            Dim dConnectionDistance As Double = System.Math.Sqrt(System.Math.Pow(CType(pntSillConLoc.X - pntHeadConLoc.X, Double), 2) + System.Math.Pow(CType(pntSillConLoc.Y - pntHeadConLoc.Y, Double), 2))

            ' The cut angle is the arccosine of the line's T over this distance: T equal to the
            ' distance gives 0, and T = 1 with distance 2 gives Pi/3 ≈ 1.047. A distance shorter
            ' than T pushes the ratio above 1, and Math.Acos then returns NaN, which is stored as
            ' is. A zero distance skips the division and gives 0.
            If (dConnectionDistance > 0) Then
                Select Case oStaySeg.Orientation
                    Case CSOrientation.Head, CSOrientation.RightStepHead, CSOrientation.LeftStepHead
                        dSegAngle = System.Math.Acos(CSettings.HeadT / dConnectionDistance)
                    Case CSOrientation.LeftSide
                        dSegAngle = System.Math.Acos(CSettings.LeftSideT / dConnectionDistance)
                    Case CSOrientation.RightSide
                        dSegAngle = System.Math.Acos(CSettings.RightSideT / dConnectionDistance)
                    Case CSOrientation.Sill
                        dSegAngle = System.Math.Acos(CSettings.SillT / dConnectionDistance)
                End Select
            Else
                dSegAngle = 0

            End If

            ' Only oCompSeg1 receives the result, even when it is the arc. A non-negative
            ' StartCutAngle sends the value to EndCutAngle, and a negative one is replaced by it.
            If (oCompSeg1.StartCutAngle >= 0) Then
                oCompSeg1.EndCutAngle = dSegAngle
            Else
                oCompSeg1.StartCutAngle = dSegAngle
            End If
        End If

        ' The pair is returned even when no rule matched, in which case both values are 0. The cut
        ' angles set above reach the caller through the ByRef segments.
        Return oCompSettings
    End Function

#End Region

End Class
