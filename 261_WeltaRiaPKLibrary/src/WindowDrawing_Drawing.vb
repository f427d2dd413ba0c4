' Finds where other grille bars cross a given grille bar and records each crossing as a notch on
' that bar's bill-of-materials entry. GetNotchLocations measures each crossing along the bar, as
' an arc length for radius check rails or a projected distance for straight bars. It then sorts
' the crossing into a full or half notch and into one of the notch-count buckets. IsRadiusScallop
' and GetRadiusGrilleBarBOMType work out whether a radius check rail is a plain radius or a
' scallop. A BOM whose BarType_Radius is Scallop gets no notches from GetNotchLocations.
Imports System.Math

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

#Region "   Window Drawing Private Routines"

#Region "       Notches"
    ''' <summary>
    ''' Rebuilds GBBom.Notches and adds to GBBom.NumberOfNotches by testing GBBom's bar against
    ''' every other bar in oGBBomList. Counts are only incremented, so calling this twice on the
    ''' same BOM doubles them. The stem thickness passed to GetConnectionLoc depends on the case:
    ''' StemTAtWideCR for wide check rails, StemT_Dead_End near a connected bar's end, and StemT
    ''' otherwise.
    ''' </summary>
    Private Sub GetNotchLocations(ByRef GBBom As GrilleBarBom, ByVal oGBBomList() As GrilleBarBom, ByVal BarT As Single, ByVal StemT As Single, ByVal RStemT As Single, ByVal StemT_Dead_End As Single, ByVal StemTAtWideCR As Single)
        Dim oNotchArray() As NotchLocation
        Dim oIntX As Point
        ' Element 0 is created here and never filled, so the first recorded notch lands at index 1
        ' and the stored array always has at least one default entry.
        ReDim Preserve oNotchArray(0)
        ' A scallop-type radius check rail skips all intersection work and ends up with only the
        ' empty element 0.
        If GBBom.BarType = GrilleBarTypes.RadiusCheckRail And GBBom.BarType_Radius = RadiusGrilleBarBOMType.Scallop Then
        Else
            Dim DeltaX As Double, DeltaY As Double
            Dim oGB As GrilleBar = GBBom.GrilleBar
            Dim DX As Double, Angle As Double
            Dim ConnectionPoint() As Single
            Dim NotchDistance As Single
            Dim BarAngle As Double, ConnectedBarAngle As Double
            Dim dx1 As Double, dx2 As Double
            Dim b1Angle, b2Angle As Double
            Dim bIsButtJoint As Boolean
            Dim da1, da2 As Single
            Dim m1, m2 As Single
            For i As Integer = 0 To UBound(oGBBomList)
                ' The Is test compares references, so the bar never notches against itself, and
                ' entries with no GrilleBar are ignored on either side.
                If GBBom.GrilleBar IsNot oGBBomList(i).GrilleBar AndAlso GBBom.GrilleBar IsNot Nothing AndAlso oGBBomList(i).GrilleBar IsNot Nothing Then
                    ' The wide-check-rail stem thickness is used only when it is non-zero; a zero
                    ' value falls back to the normal StemT.
                    If oGBBomList(i).BarIsWideCheckrail And Not StemTAtWideCR = 0 Then
                        ConnectionPoint = GetConnectionLoc(oGB, oGBBomList(i).GrilleBar, BarT, StemTAtWideCR, RStemT)
                    Else
                        ConnectionPoint = GetConnectionLoc(oGB, oGBBomList(i).GrilleBar, BarT, StemT, RStemT)
                    End If
                    ' GetConnectionLoc signals "no intersection" with -999 in either coordinate,
                    ' and such pairs are skipped.
                    If Not ConnectionPoint(0) = -999 And Not ConnectionPoint(1) = -999 Then
                        ' Despite their names, DeltaX and DeltaY here are the distances from the
                        ' connection point to the connected bar's start and end points.
                        DeltaX = Sqrt((ConnectionPoint(0) - oGBBomList(i).GrilleBar.DrawStartX) ^ 2 + (ConnectionPoint(1) - oGBBomList(i).GrilleBar.DrawStartY) ^ 2)
                        DeltaY = Sqrt((ConnectionPoint(0) - oGBBomList(i).GrilleBar.DrawEndX) ^ 2 + (ConnectionPoint(1) - oGBBomList(i).GrilleBar.DrawEndY) ^ 2)
                        ' When the crossing sits within a quarter bar thickness of the connected
                        ' bar's end, the point is recomputed with the dead-end stem thickness, and
                        ' it can come back as -999 again.
                        If DeltaX < BarT / 4 Or DeltaY < BarT / 4 Then ConnectionPoint = GetConnectionLoc(oGB, oGBBomList(i).GrilleBar, BarT, StemT_Dead_End, RStemT)
                        If Not ConnectionPoint(0) = -999 And Not ConnectionPoint(1) = -999 Then
                            If oGB.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
                                ' The chord from the BOM start to the connection point is turned
                                ' into an arc length. For example, with OSRadius 10 and chord 10,
                                ' Asin(0.5) is about 0.5236, giving 10.47 when the point lies
                                ' above CenterY and 62.83 − 10.47 = 52.36 (the long way round)
                                ' otherwise.
                                DX = Sqrt((GBBom.StartX - ConnectionPoint(0)) ^ 2 + (GBBom.StartY - ConnectionPoint(1)) ^ 2)
                                If ConnectionPoint(1) > oGB.CenterY Then
                                    NotchDistance = 2 * GBBom.OSRadius * Asin(DX / 2 / GBBom.OSRadius)
                                Else
                                    NotchDistance = GBBom.OSRadius * ((2 * System.Math.PI) - (2 * Asin(DX / 2 / GBBom.OSRadius)))
                                End If
                                'Dev 359 - ensure grille bar and connected grille bar donot build notches in the width area of radius
                                If oGB.DrawStartY > oGB.DrawEndY Then
                                    da1 = oGB.DrawEndX
                                Else
                                    da1 = oGB.DrawStartX
                                End If
                                If oGBBomList(i).GrilleBar.DrawStartY > oGBBomList(i).GrilleBar.DrawEndY Then
                                    da2 = oGBBomList(i).GrilleBar.DrawEndX
                                Else
                                    da2 = oGBBomList(i).GrilleBar.DrawStartX
                                End If
                                ' da1 and da2 are the X values at the lower-Y end of each bar. If
                                ' they lie within half a bar thickness of each other,
                                ' NotchDistance becomes -1, which fails the range test below, so
                                ' no notch is made.
                                If Abs(da1 - da2) < BarT / 2 Then NotchDistance = -1
                            Else
                                ' The distance from the start to the connection point is projected
                                ' onto the bar's direction. For example, a point 10 away at 60°
                                ' off the bar axis gives 10 × cos 60° = 5.
                                Angle = GetAngle(GBBom.StartX, GBBom.StartY, GBBom.EndX, GBBom.EndY)
                                DeltaX = Sqrt((ConnectionPoint(0) - GBBom.StartX) ^ 2 + (ConnectionPoint(1) - GBBom.StartY) ^ 2)
                                DeltaY = Abs(GetAngle(GBBom.StartX, GBBom.StartY, ConnectionPoint(0), ConnectionPoint(1)) - Angle)
                                NotchDistance = DeltaX * Cos(DeltaY)
                            End If
                            ' Crossings within a quarter bar thickness of either end of the BOM
                            ' length are not notched.
                            If NotchDistance > BarT / 4 And NotchDistance < GBBom.Length - BarT / 4 Then
                                ReDim Preserve oNotchArray(UBound(oNotchArray) + 1)
                                ' Notch coordinates are stored relative to the BOM start point,
                                ' not in drawing coordinates.
                                oNotchArray(UBound(oNotchArray)).x = ConnectionPoint(0) - GBBom.StartX
                                oNotchArray(UBound(oNotchArray)).y = ConnectionPoint(1) - GBBom.StartY
                                If oGBBomList(i).BarIsWideCheckrail Then oNotchArray(UBound(oNotchArray)).BarIsWideCheckrail = True
                                oNotchArray(UBound(oNotchArray)).NotchBarThickness = oGBBomList(i).BarThickness
                                Dim intsecP() As Single
                                ' Zero stem thicknesses give the centreline intersection, which is
                                ' used as the notch centre, while ConnectionPoint is the
                                ' stem-adjusted edge.
                                intsecP = GetConnectionLoc(oGB, oGBBomList(i).GrilleBar, BarT, 0.0, 0.0)
                                oNotchArray(UBound(oNotchArray)).NotchCenterP = New Point(intsecP(0) - GBBom.StartX, intsecP(1) - GBBom.StartY)
                                ' Length repeats the arc computation for radius bars; for straight
                                ' bars it is the direct distance from the start to the connection
                                ' point.
                                If oGB.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
                                    DX = Sqrt((GBBom.StartX - ConnectionPoint(0)) ^ 2 + (GBBom.StartY - ConnectionPoint(1)) ^ 2)
                                    If ConnectionPoint(1) > oGB.CenterY Then
                                        oNotchArray(UBound(oNotchArray)).Length = 2 * GBBom.OSRadius * Asin(DX / 2 / GBBom.OSRadius)
                                    Else
                                        oNotchArray(UBound(oNotchArray)).Length = GBBom.OSRadius * ((2 * System.Math.PI) - (2 * Asin(DX / 2 / GBBom.OSRadius)))
                                    End If
                                Else
                                    oNotchArray(UBound(oNotchArray)).Length = Sqrt((oNotchArray(UBound(oNotchArray)).x) ^ 2 + (oNotchArray(UBound(oNotchArray)).y) ^ 2)
                                End If
                                With oNotchArray(UBound(oNotchArray))
                                    If GBBom.BarType = GrilleBarTypes.RadiusCheckRail Then
                                        .NotchWidth = BarT
                                    Else
                                        ' The width is twice the gap between the centre point and
                                        ' the edge point along the bar. For example, a centre 20
                                        ' away and an edge 19.5 away give a width of 1.
                                        .NotchWidth = 2 * Abs(Sqrt((.NotchCenterP.X) ^ 2 + (.NotchCenterP.Y) ^ 2) - oNotchArray(UBound(oNotchArray)).Length)
                                    End If
                                End With
                                If Not oGB.GrilleBarType = GrilleBarTypes.RadiusCheckRail And Not oGBBomList(i).GrilleBar.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
                                    m1 = (oGB.DrawEndY - oGB.DrawStartY) / (oGB.DrawEndX - oGB.DrawStartX)
                                    m2 = (oGBBomList(i).GrilleBar.DrawEndY - oGBBomList(i).GrilleBar.DrawStartY) / (oGBBomList(i).GrilleBar.DrawEndX - oGBBomList(i).GrilleBar.DrawStartX)
                                    ' CutAngle is 90° minus the angle between the two bar
                                    ' directions, taken as an absolute value. For example,
                                    ' directions of 0 and π/3 give 90 − 60 = 30.
                                    b1Angle = Atan2(oGB.DrawEndY - oGB.DrawStartY, oGB.DrawEndX - oGB.DrawStartX)
                                    b2Angle = Atan2(oGBBomList(i).GrilleBar.DrawEndY - oGBBomList(i).GrilleBar.DrawStartY, oGBBomList(i).GrilleBar.DrawEndX - oGBBomList(i).GrilleBar.DrawStartX)
                                    If b1Angle > b2Angle Then
                                        oNotchArray(UBound(oNotchArray)).CutAngle = (PI / 2 - (b1Angle - b2Angle)) * 180 / PI
                                    Else
                                        oNotchArray(UBound(oNotchArray)).CutAngle = (PI / 2 - (b2Angle - b1Angle)) * 180 / PI
                                    End If
                                    oNotchArray(UBound(oNotchArray)).CutAngle = Abs(oNotchArray(UBound(oNotchArray)).CutAngle)
                                End If
                                dx1 = Sqrt((oGBBomList(i).GrilleBar.DrawStartX - ConnectionPoint(0)) ^ 2 + (oGBBomList(i).GrilleBar.DrawStartY - ConnectionPoint(1)) ^ 2)
                                dx2 = Sqrt((oGBBomList(i).GrilleBar.DrawEndX - ConnectionPoint(0)) ^ 2 + (oGBBomList(i).GrilleBar.DrawEndY - ConnectionPoint(1)) ^ 2)
                                ' Every notch starts as a full notch and becomes a half notch only
                                ' when the crossing is within one bar thickness of either end of
                                ' the connected bar.
                                oNotchArray(UBound(oNotchArray)).NotchType = NotchTypes.FullNotch
                                If dx1 > BarT And dx2 > BarT Then
                                    oNotchArray(UBound(oNotchArray)).NotchType = NotchTypes.FullNotch
                                Else
                                    ' oIntX is the BOM midpoint, set only for non-radius BOMs.
                                    ' When the BOM is a radius bar it stays Nothing, and a radius
                                    ' connected bar then leaves the notch full.
                                    If GBBom.BarType <> GrilleBarTypes.RadiusCheckRail Then oIntX = New Point(GBBom.StartX + (GBBom.EndX - GBBom.StartX) / 2, GBBom.StartY + (GBBom.EndY - GBBom.StartY) / 2)
                                    If oGBBomList(i).GrilleBar.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
                                        If oIntX IsNot Nothing Then
                                            Dim dRadiusCenterFromIntersectionPoint As Double
                                            ' The side is chosen by whether the BOM midpoint lies
                                            ' outside the connected arc's circle (right) or inside
                                            ' it (left).
                                            dRadiusCenterFromIntersectionPoint = Sqrt((oIntX.X - oGBBomList(i).GrilleBar.CenterX) ^ 2 + (oIntX.Y - oGBBomList(i).GrilleBar.CenterY) ^ 2)
                                            If dRadiusCenterFromIntersectionPoint > oGBBomList(i).GrilleBar.Radius Then
                                                oNotchArray(UBound(oNotchArray)).NotchType = NotchTypes.HalfNotchRight
                                            Else
                                                oNotchArray(UBound(oNotchArray)).NotchType = NotchTypes.HalfNotchLeft
                                            End If
                                        End If
                                    Else
                                        If Not GBBom.GrilleBar.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
                                            BarAngle = GetAngle(GBBom.GrilleBar)
                                            ' The connected bar's direction is taken pointing away
                                            ' from whichever end is near the crossing, so the
                                            ' angle describes which way the connected bar leaves
                                            ' the joint.
                                            If dx1 <= BarT Then
                                                ConnectedBarAngle = GetAngle(oGBBomList(i).GrilleBar)
                                            Else
                                                ConnectedBarAngle = GetAngle(oGBBomList(i).GrilleBar.DrawEndX, oGBBomList(i).GrilleBar.DrawEndY, oGBBomList(i).GrilleBar.DrawStartX, oGBBomList(i).GrilleBar.DrawStartY)
                                            End If
                                            If ConnectedBarAngle > BarAngle Then
                                                ' The angle difference is pulled down to at most π
                                                ' by steps of π before deciding left versus right.
                                                Do While ConnectedBarAngle - BarAngle > PI
                                                    ConnectedBarAngle = ConnectedBarAngle - PI
                                                Loop
                                            Else
                                                Do While BarAngle - ConnectedBarAngle > PI
                                                    ConnectedBarAngle = ConnectedBarAngle + PI
                                                Loop
                                            End If
                                            If ConnectedBarAngle > BarAngle Then
                                                oNotchArray(UBound(oNotchArray)).NotchType = NotchTypes.HalfNotchLeft
                                            Else
                                                oNotchArray(UBound(oNotchArray)).NotchType = NotchTypes.HalfNotchRight
                                            End If
                                        Else
                                            ' A radius BOM bar meeting a straight bar near its end
                                            ' is always marked a left half notch.
                                            oNotchArray(UBound(oNotchArray)).NotchType = NotchTypes.HalfNotchLeft
                                        End If
                                    End If
                                End If
                                oNotchArray(UBound(oNotchArray)).GrilleBar = oGBBomList(i).GrilleBar
                                ' The joint is a butt joint when the connection point is within
                                ' one bar thickness of any of the four bar end points.
                                Dim Dist(3) As Double
                                Dist(0) = Sqrt((oGB.DrawStartX - ConnectionPoint(0)) ^ 2 + (oGB.DrawStartY - ConnectionPoint(1)) ^ 2)
                                Dist(1) = Sqrt((oGB.DrawEndX - ConnectionPoint(0)) ^ 2 + (oGB.DrawEndY - ConnectionPoint(1)) ^ 2)
                                Dist(2) = Sqrt((oGBBomList(i).GrilleBar.DrawStartX - ConnectionPoint(0)) ^ 2 + (oGBBomList(i).GrilleBar.DrawStartY - ConnectionPoint(1)) ^ 2)
                                Dist(3) = Sqrt((oGBBomList(i).GrilleBar.DrawEndX - ConnectionPoint(0)) ^ 2 + (oGBBomList(i).GrilleBar.DrawEndY - ConnectionPoint(1)) ^ 2)
                                bIsButtJoint = False
                                If Dist(0) < BarT Or Dist(1) < BarT Or Dist(2) < BarT Or Dist(3) < BarT Then bIsButtJoint = True
                                If Not oGB.GrilleBarType = GrilleBarTypes.RadiusCheckRail And Not oGBBomList(i).GrilleBar.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
                                    b1Angle = GetAngle(oGB) * 180 / PI
                                    b2Angle = GetAngle(oGBBomList(i).GrilleBar) * 180 / PI
                                    ' This accepts angle differences within about one degree of a
                                    ' multiple of 90, including 0 and 180. For example, 89.5 gives
                                    ' CInt(0.994) = 1 with 1.006 ≥ 1 and 0.983 ≤ 1, so it passes.
                                    ' A difference of 45 gives CInt(0.5) = 0 under banker's
                                    ' rounding, and 44/90 ≤ 0 fails, so it counts as non-90.
                                    If (Abs(b1Angle - b2Angle) + 1) / 90 >= CInt(Abs(b1Angle - b2Angle) / 90) And (Abs(b1Angle - b2Angle) - 1) / 90 <= CInt(Abs(b1Angle - b2Angle) / 90) Then
                                        If bIsButtJoint Then
                                            GBBom.NumberOfNotches.StraightStraight90ButtJoint += 1
                                        Else
                                            GBBom.NumberOfNotches.StraightStraight90 += 1
                                        End If
                                    Else
                                        If bIsButtJoint Then
                                            GBBom.NumberOfNotches.StraightStraightNon90ButtJoint += 1
                                        Else
                                            GBBom.NumberOfNotches.StraightStraightNon90 += 1
                                        End If
                                    End If
                                ElseIf Not oGB.GrilleBarType = GrilleBarTypes.RadiusCheckRail Or Not oGBBomList(i).GrilleBar.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
                                    ' This branch is reached when exactly one of the two bars is a
                                    ' radius check rail.
                                    If bIsButtJoint Then
                                        GBBom.NumberOfNotches.StraightRadiusButtJoint += 1
                                    Else
                                        GBBom.NumberOfNotches.StraightRadius += 1
                                    End If
                                Else
                                    ' Both bars are radius check rails, and butt joints are not
                                    ' separated out in this case.
                                    GBBom.NumberOfNotches.RadiusRadius += 1
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The array replaces any earlier notches, including in the skipped scallop case.
        GBBom.Notches = oNotchArray
    End Sub
    ''' <summary>
    ''' Returns True when at least two (glass radius segment, bar radius segment) pairs share a
    ''' centre within tolerance. Bar segments centred on the bar's own centre are not counted. It
    ''' returns False for non-radius bars, a missing bar or glass, or glass with no segments.
    ''' </summary>
    Private Function IsRadiusScallop(ByVal oGB As GrilleBar, ByVal oGlass As Glass) As Boolean
        ' Centres are compared per axis with an absolute tolerance of 0.0001 drawing units.
        Dim dTolarance As Double = 0.0001
        Dim iSameRadiusCount = 0
        If oGB IsNot Nothing AndAlso oGB.GrilleBarType = GrilleBarTypes.RadiusCheckRail AndAlso oGlass IsNot Nothing AndAlso oGlass.GlassSegments.Count > 0 Then
            Dim oGlassSegment As ISegment
            Dim oGlassRadius As RadiusSegment
            Dim oGBSegment As ISegment
            Dim oGBRadius As RadiusSegment
            For Each oGlassSegment In oGlass.GlassSegments
                If oGlassSegment.SegmentType = SegmentTypes.RadiusType Then
                    oGlassRadius = CType(oGlassSegment, RadiusSegment)
                    For Each oGBSegment In oGB.GrilleBarSegments
                        If oGBSegment.SegmentType = SegmentTypes.RadiusType Then
                            oGBRadius = CType(oGBSegment, RadiusSegment)
                            If Abs(oGlassRadius.CenterX - oGBRadius.CenterX) <= dTolarance And Abs(oGlassRadius.CenterY - oGBRadius.CenterY) <= dTolarance Then
                                ' A segment centred on the bar's own centre is the main arc and is
                                ' excluded, so only the extra arcs that follow the glass are
                                ' counted.
                                If Abs(oGB.CenterX - oGBRadius.CenterX) <= dTolarance And Abs(oGB.CenterY - oGBRadius.CenterY) <= dTolarance Then
                                    'This is the radius center
                                Else
                                    iSameRadiusCount += 1
                                End If

                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' A single matching arc is not enough; two or more matching arcs mark the bar as a
        ' scallop.
        If iSameRadiusCount >= 2 Then Return True Else Return False

    End Function
    ''' <summary>
    ''' Non-radius bars get NA, and radius check rails get Radius unless IsRadiusScallop reports
    ''' Scallop. Scallop is the value that makes GetNotchLocations skip notching when it is stored
    ''' in a BOM's BarType_Radius.
    ''' </summary>
    Private Function GetRadiusGrilleBarBOMType(ByVal oGB As GrilleBar, ByVal oGlass As Glass) As RadiusGrilleBarBOMType
        Dim oRetType As RadiusGrilleBarBOMType = RadiusGrilleBarBOMType.NA
        Dim blnCheck As Boolean
        If oGB.GrilleBarType = GrilleBarTypes.RadiusCheckRail Then
            oRetType = RadiusGrilleBarBOMType.Radius
            blnCheck = IsRadiusScallop(oGB, oGlass)
            If blnCheck Then
                oRetType = RadiusGrilleBarBOMType.Scallop
            End If
        End If
        Return oRetType
    End Function

#End Region

#End Region

End Class
