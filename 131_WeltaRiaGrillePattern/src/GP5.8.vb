' Computes the vertical start and height of the area a grille pattern may fill inside one glass
' pane, and returns both through the ByRef DOStartY and DOHeight arguments. It measures from
' either the daylight opening or the glass edge, as JoineryInfo selects, and shrinks that area by
' the joinery's light-speed offsets. The start is chosen by window type, and the height by glass
' shape, using frame dimensions such as the pitch angle, the radius point and the axis offsets.
' Positions stay relative to the window until the window's StartY is added back at the end, and
' compensated segments, when there are any, take precedence.
Imports System.Math
Imports WeltaRia.WindowTypes
Imports WeltaRia.FrameSelectEnum
Imports WeltaRia.Utilities
Imports WeltaRia

Partial Public Class GP5
    Inherits clsGrillePattern


#Region "GrillePatternXX --Sub Procedures --Getting the DOHeight"
    ''' <summary>
    ''' DOStartY is replaced on every path. DOHeight is replaced for every glass shape except 30,
    ''' where it keeps what the window-type step or the caller left.
    ''' </summary>
    Private Function GetDOHeight(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartY As Single, ByRef DOHeight As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim Coms As CompSettings
        Dim pitchAngleRad As Single
        Dim StartX As Single
        Dim StartY As Single
        Dim Width As Single
        Dim Height As Single
        Dim BripHeightOffset As Single
        Dim BripWidthOffset As Single

        Dim Comps() As CompSegment
        Dim AvailableHt As Single

        Dim DLV As LineSegment
        Dim CompSeg As CompSegment
        Dim CSegs() As CompSegment
        Dim ShapeRadiusPnt As Single

        ' Falls back to the short side and stays 0 when neither dimension exists; only the Hip and
        ' Gothic Arch formulas use it.
        If owindow.Dimensions.Item("Frame Radius Point Offset") IsNot Nothing Then
            ShapeRadiusPnt = owindow.Dimensions.Item("Frame Radius Point Offset").Value
        ElseIf owindow.Dimensions.Item("Frame Short Side") IsNot Nothing Then
            ShapeRadiusPnt = owindow.Dimensions.Item("Frame Short Side").Value
        End If


        Dim FinalHeight As Single
        Dim HipSegs As SegmentList
        Dim FinalStartY As Single
        Dim DOBripToX As Single
        Dim DOBripToY As Single
        Dim MinX As Single
        Dim MaxX As Single
        Dim MinY As Single
        Dim MaxY As Single
        Dim XA As Single = 0
        Dim YA As Single = 0

        ' The Y value is read in the same branch as its X partner, so the two are expected
        ' together. Both stay 0 when neither pair exists, which puts the arc or peak reference at
        ' the window origin.
        If owindow.Dimensions.Item("Frame XA") IsNot Nothing Then
            XA = owindow.Dimensions.Item("Frame XA").Value
            YA = owindow.Dimensions.Item("Frame YA").Value
        ElseIf owindow.Dimensions.Item("Frame X-Axis") IsNot Nothing Then
            XA = owindow.Dimensions.Item("Frame X-Axis").Value
            YA = owindow.Dimensions.Item("Frame Y-Axis").Value
        End If


        ' The value goes straight into Cos and Tan, so it is taken as radians. When absent it
        ' stays 0, giving Cos 1 and Tan 0, so the pitched terms below reduce to plain offsets.
        If owindow.Dimensions.Item("Frame Pitch Angle") IsNot Nothing Then
            pitchAngleRad = owindow.Dimensions.Item("Frame Pitch Angle").Value
        End If
        ' Conceptual Dimensions
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            ' Subtracting the window origin makes the start relative to the window, and the height
            ' formulas below depend on that relative frame.
            StartX = oGlass.DOStartX - owindow.StartX
            StartY = oGlass.DOStartY - owindow.StartY
        Else
            StartX = oGlass.StartX - owindow.StartX
            StartY = oGlass.StartY - owindow.StartY
        End If

        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            Width = oGlass.DOWidth
            Height = oGlass.DOHeight
            HipSegs = oGlass.DOSegments
        Else
            Width = oGlass.Width
            Height = oGlass.Height
            HipSegs = oGlass.GlassSegments
        End If


        BripWidthOffset = JoineryI.LightSpeedWidthOffset
        BripHeightOffset = JoineryI.LightSpeedHeightOffset

        ' Head and sill both take the negated height offset and the side takes the negated width
        ' offset before CalcCompLengths compensates the segments.
        Coms.HeadO = -BripHeightOffset
        Coms.SideO = -BripWidthOffset
        Coms.SillO = -BripHeightOffset

        ' With no segments, Comps stays Nothing and every later step falls back to the formulas.
        If Not IsNothing(HipSegs) Then
            CSegs = GetCompSegments(HipSegs, oGlass.GlassShape, oGlass.GlassFacing)
            Comps = CalcCompLengths(CSegs, Coms)


        End If

        Select Case (owindow.WindowType)
            Case 9 'Trapezoid
                ' The start moves up by h/cos plus w·tan. For example, h=1 and w=0.5 give StartY+1
                ' at pitch 0, and about StartY+1.14+0.27 at 0.5 rad.
                DOStartY = StartY + (BripHeightOffset / Cos(pitchAngleRad)) + (BripWidthOffset * Tan(pitchAngleRad))
            Case 30


                If Not IsNothing(Comps) Then
                    ' These seeds mean coordinates beyond ±999 are never picked up. Minima come
                    ' only from start points and maxima only from end points.
                    MinX = 999
                    MinY = 999
                    MaxY = -999
                    MaxX = -999

                    For Each CompSeg In Comps
                        If Not IsNothing(CompSeg.LineSeg) Then
                            DLV = New LineSegment(CompSeg.StartPoint.X, CompSeg.StartPoint.Y, CompSeg.EndPoint.X, CompSeg.EndPoint.Y)
                            If DLV.StartX < MinX Then
                                MinX = DLV.StartX
                            End If
                            If DLV.StartY < MinY Then
                                MinY = DLV.StartY
                            End If
                            If DLV.EndX > MaxX Then
                                MaxX = DLV.EndX
                            End If
                            If DLV.EndY > MaxY Then
                                MaxY = DLV.EndY
                            End If
                        End If
                    Next
                    DOBripToX = MaxX - MinX
                    DOBripToY = MaxY - MinY
                    DOStartY = MinY
                    DOHeight = DOBripToY
                Else
                    ' Without segments, the offset is removed at both top and bottom; for example,
                    ' Height 40 with offset 1 gives a start 1 up and a height of 38.
                    DOStartY = StartY + BripHeightOffset
                    DOHeight = Height - 2 * BripHeightOffset


                End If
            Case Else
                DOStartY = StartY + BripHeightOffset

        End Select

        ' Shapes that use DOStartY here see the relative value from the window-type step, not yet
        ' shifted by the window's StartY.
        Select Case oGlass.GlassShape
            Case 3 'Lattice Rectangular
                ' Height 40, h=1, w=0.5 gives 38 at pitch 0, and about 40−1−1.14−0.27 = 37.59 at
                ' 0.5 rad.
                DOHeight = Height - BripHeightOffset - BripHeightOffset / Cos(pitchAngleRad) - _
                                BripWidthOffset * Tan(pitchAngleRad)
            Case 4 'Transom Rectangular
                DOHeight = Height - BripHeightOffset - BripHeightOffset / Cos(pitchAngleRad)
            Case 5 'Lattice Slope Top Rectangular

                DOHeight = Height - BripHeightOffset - BripHeightOffset / Cos(pitchAngleRad) - _
                          BripWidthOffset * Tan(pitchAngleRad) '(4.2.11)
            Case 9 'Trapezoid
                ' Both ends are pitched here, so the pitched offset terms are doubled.
                DOHeight = Height - 2 * BripHeightOffset / Cos(pitchAngleRad) - _
                                2 * BripWidthOffset * Tan(pitchAngleRad)
            Case 11 'Slope Top Rectangular
                DOHeight = Height - BripHeightOffset - (BripHeightOffset / Cos(pitchAngleRad))
            Case 13 'Hip
                If owindow.Facing = 0 Then
                    ' AvailableHt is the distance from the arc centre, ShapeRadiusPnt in from one
                    ' side, to the pane start, less the height offset. The height is that radius's
                    ' vertical reach at the offset far edge, minus the offset start. Facing
                    ' decides which side the centre is measured from. If the horizontal distance
                    ' exceeds the radius, Sqrt returns NaN.
                    AvailableHt = Sqrt((owindow.Width - StartX - ShapeRadiusPnt) ^ 2 + (StartY - ShapeRadiusPnt) ^ 2) - BripHeightOffset
                    DOHeight = Sqrt(AvailableHt ^ 2 - (owindow.Width - (StartX + Width) - ShapeRadiusPnt + BripWidthOffset) ^ 2) - _
                                    (StartY - ShapeRadiusPnt + BripHeightOffset)
                Else
                    AvailableHt = Sqrt((StartX + Width - ShapeRadiusPnt) ^ 2 + (StartY - ShapeRadiusPnt) ^ 2) - BripHeightOffset
                    DOHeight = Sqrt(AvailableHt ^ 2 - (StartX - ShapeRadiusPnt + BripWidthOffset) ^ 2) - _
                                    (StartY - ShapeRadiusPnt + BripHeightOffset)
                End If

            Case 15 'Gothic Arch
                If owindow.Facing = 0 Then
                    AvailableHt = owindow.Width - StartX - BripWidthOffset - ShapeRadiusPnt
                    DOHeight = owindow.Height - owindow.Width + ShapeRadiusPnt - DOStartY + Sqrt(AvailableHt ^ 2 - (owindow.Width - (StartX + Width) - ShapeRadiusPnt + BripWidthOffset) ^ 2)
                Else
                    AvailableHt = StartX + Width - ShapeRadiusPnt - BripWidthOffset
                    DOHeight = owindow.Height - owindow.Width + ShapeRadiusPnt - DOStartY + Sqrt(AvailableHt ^ 2 - (StartX - ShapeRadiusPnt + BripWidthOffset) ^ 2)
                End If
                ' Inside this case, the first compensated segment's height also replaces the
                ' formula result.
                If Not IsNothing(Comps) Then
                    If Comps.Length > 0 Then
                        DOHeight = Comps(0).OAHeight
                    End If
                End If

            Case 17 'Radial Top
                If owindow.Facing = 0 Then 'Mirror
                    ' The centre sits at (−XA, −YA) relative to the window, mirrored across the
                    ' width when Facing is 0. The radius reaches the pane's lower outer corner,
                    ' less the height offset.
                    AvailableHt = Sqrt((XA + owindow.Width - StartX - Width) ^ 2 + (YA + StartY + Height) ^ 2) - BripHeightOffset
                    DOHeight = Sqrt(AvailableHt ^ 2 - (XA + owindow.Width - (StartX + Width) + BripWidthOffset) ^ 2) - (YA + DOStartY)
                Else 'Standard
                    AvailableHt = Sqrt((XA + StartX) ^ 2 + (YA + StartY + Height) ^ 2) - BripHeightOffset
                    DOHeight = Sqrt(AvailableHt ^ 2 - (XA + StartX + BripWidthOffset) ^ 2) - (YA + DOStartY)
                End If


            Case 19 'Right Angle Top
                If owindow.Facing = 0 Then 'Mirror
                    ' Same construction as Radial Top, but the radius is measured to the pane's
                    ' start row rather than its bottom.
                    AvailableHt = Sqrt((XA + owindow.Width - StartX) ^ 2 + (YA + StartY) ^ 2) - BripHeightOffset
                    DOHeight = Sqrt(AvailableHt ^ 2 - (XA + owindow.Width - (StartX + Width) + BripWidthOffset) ^ 2) - (YA + DOStartY)
                Else 'Standard
                    AvailableHt = Sqrt((XA + StartX + Width) ^ 2 + (YA + StartY) ^ 2) - BripHeightOffset
                    DOHeight = Sqrt(AvailableHt ^ 2 - (XA + StartX + BripWidthOffset) ^ 2) - (YA + DOStartY)
                End If


            Case 23 'Mixed Arch Top
                If owindow.Facing = 0 Then 'Mirror
                    ' The arc centre lies Major Radius minus window height from the window's Y
                    ' origin. AvailableHt is the distance from it to the pane corner, and the
                    ' height offset is removed afterwards.
                    AvailableHt = Sqrt((owindow.Width - StartX - Width) ^ 2 + (owindow.Dimensions.Item("Frame Major Radius").Value - owindow.Height + StartY + Height) ^ 2)
                    DOHeight = Sqrt((AvailableHt - BripHeightOffset) ^ 2 - (owindow.Width - StartX - Width + BripWidthOffset) ^ 2) _
                        - (owindow.Dimensions.Item("Frame Major Radius").Value - owindow.Height) - StartY - BripHeightOffset
                Else 'Standard
                    AvailableHt = Sqrt((StartX) ^ 2 + (owindow.Dimensions.Item("Frame Major Radius").Value - owindow.Height + StartY + Height) ^ 2)
                    DOHeight = Sqrt((AvailableHt - BripHeightOffset) ^ 2 - (StartX + BripWidthOffset) ^ 2) _
                        - (owindow.Dimensions.Item("Frame Major Radius").Value - owindow.Height) - StartY - BripHeightOffset
                End If

            Case 26 'Triangle Peaked Top
                ' Peaked and notch tops share one formula: the distance from (−XA, −YA) to the
                ' pane top, less the offset, taken back to a vertical at horizontal distance XA.
                AvailableHt = Sqrt((XA) ^ 2 + (YA + (StartY + Height)) ^ 2) - BripHeightOffset
                DOHeight = Sqrt(AvailableHt ^ 2 - (XA) ^ 2) - YA - DOStartY
            Case 27 'Triangle Notch Top
                AvailableHt = Sqrt((XA) ^ 2 + (YA + (StartY + Height)) ^ 2) - BripHeightOffset
                DOHeight = Sqrt(AvailableHt ^ 2 - (XA) ^ 2) - YA - DOStartY
            ' Leaves DOHeight as the window-type bounding box set it, or as passed in when the
            ' window type is not 30.
            Case 30

            Case Else
                ' Height 40 with offset 1 gives 38.
                DOHeight = Height - 2 * BripHeightOffset
        End Select

        ' Adding the window's StartY undoes the subtraction made when StartY was set, so DOStartY
        ' is reported in the same frame as the glass.
        DOStartY = DOStartY + owindow.StartY
        ' The first compensated segment's overall height and start replace every DOStartY and
        ' DOHeight computed above; when Comps is Nothing or empty, the computed values are kept.
        If Not IsNothing(Comps) Then
            If Comps.Length > 0 Then
                FinalHeight = Comps(0).OAHeight
                FinalStartY = Comps(0).OAStartY
                DOStartY = FinalStartY
                DOHeight = FinalHeight
            End If
        End If
    End Function

#End Region
End Class
