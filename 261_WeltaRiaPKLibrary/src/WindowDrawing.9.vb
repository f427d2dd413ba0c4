Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing
Imports System.ComponentModel
Imports ZALDETIA.Components.RenderControl
Imports WeltaRia.Components
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

#Region "Private Supporting Methods"

    ''' <summary>
    ''' Returns the faces parallel to the bar. Straight faces are oriented like the bar, and
    ''' arcs have a positive EndAngle. BarWidth is set only for two faces of the same kind.
    ''' </summary>
    Private Function GetParallelLines(ByVal oGB As GrilleBar, ByRef BarWidth As Single) As SegmentList
        '*****************************************************************************
        ' This method will find the line segments on a grille bar that run parallel
        ' to the centerline.  Each straight line on a grilleBar has two parallel line
        ' segments representing the outside faces of the grilleBar.
        ' Some grilleBars will not have straight lines, these are defined as not
        ' having a barType of Straight and radius segments should be used in addition
        ' to the straight line segments when describing the outer most face of the 
        ' grilleBar.
        '******************************************************************************
        Dim dGBAngle As Double
        Dim dT As Double
        Dim oLS As LineSegment
        Dim oLS2 As LineSegment
        Dim oRS As RadiusSegment
        Dim oSeg As ISegment
        Dim oParallelSegs As New SegmentList
        Dim oR1 As RadiusSegment
        Dim dTolerance As Double = PI / 180

        'get the angle of the grilleBar and this will be used as a target angle

        'Bug07410 - For radial checkrails, AngleBetweenXY function returns a funny value
        'So radial checkrails are handled separately when getting the faces on each side
        If Not oGB.GrilleBarType = GrilleBarTypes.Radial Then dGBAngle = GetAngle(oGB)

        'get the parallelLines from the grilleBar
        For Each oSeg In oGB.GrilleBarSegments
            'deal with straight line segments
            If oSeg.SegmentType() = SegmentTypes.Line And Not oGB.GrilleBarType = GrilleBarTypes.Radial Then
                'Initialize the line segment
                oLS = CType(oSeg, LineSegment)
                '(angleBetweenXY does not take into account the angle direction of the line, so it will find twin lines that are in the same line but
                'one is going one way and the other is going the reverse way.)

                'get the angle and check to see if it the same or a reverse, either way it is parallel to the grilleBar
                dT = GetAngle(oLS)
                ' Accepts a face within one degree of the bar angle, also after subtracting
                ' 2*PI for angles that wrap around.
                If dT + dTolerance > dGBAngle And dT - dTolerance < dGBAngle Or _
                    dT - 2 * PI + dTolerance > dGBAngle And dT - 2 * PI - dTolerance < dGBAngle Then
                    'add the segment to the collection
                    oParallelSegs.Add(oLS)

                ElseIf dT + PI + dTolerance > dGBAngle And dT + PI - dTolerance < dGBAngle Then
                    oLS2 = New LineSegment
                    oLS2.StartX = oLS.EndX
                    oLS2.StartY = oLS.EndY
                    oLS2.EndX = oLS.StartX
                    oLS2.EndY = oLS.StartY
                    oParallelSegs.Add(oLS2)
                ElseIf dT - PI + dTolerance > dGBAngle And dT - PI - dTolerance < dGBAngle Then
                    oLS2 = New LineSegment
                    oLS2.StartX = oLS.EndX
                    oLS2.StartY = oLS.EndY
                    oLS2.EndX = oLS.StartX
                    oLS2.EndY = oLS.StartY
                    oParallelSegs.Add(oLS2)
                End If
            ElseIf oSeg.SegmentType() = SegmentTypes.Radius Then 'deal with radius segments
                'Initialize the radius segment
                oRS = CType(oSeg, RadiusSegment)
                'check to see if the radius segment shares the center of the grilleBar
                If oRS.CenterX + dTolerance > oGB.CenterX And oRS.CenterX - dTolerance < oGB.CenterX And
                    oRS.CenterY + dTolerance > oGB.CenterY And oRS.CenterY - dTolerance < oGB.CenterY Then
                    ' A negative EndAngle is turned into a positive sweep ending where the old
                    ' one started. Example: StartAngle 1.0 with EndAngle -0.5 gives StartAngle
                    ' 0.5 and EndAngle 0.5.
                    If oRS.EndAngle > 0 Then
                        oParallelSegs.Add(oRS)
                    Else
                        oR1 = New RadiusSegment
                        oR1.CenterX = oRS.CenterX
                        oR1.CenterY = oRS.CenterY
                        oR1.EndAngle = Math.Abs(oRS.EndAngle)
                        oR1.Radius = oRS.Radius
                        oR1.SegmentType = SegmentTypes.Radius
                        oR1.StartAngle = oRS.StartAngle - oR1.EndAngle
                        oParallelSegs.Add(oR1)
                    End If
                End If
            End If
        Next

        'get the bar width
        If oParallelSegs.Count = 2 Then
            If oParallelSegs(0).SegmentType = SegmentTypes.Radius And
            oParallelSegs(1).SegmentType = SegmentTypes.Radius Then
                ' Concentric faces: the width is the difference of the radii. Example: 10 and
                ' 9.25 give 0.75.
                BarWidth = Math.Abs(CType(oParallelSegs(0), RadiusSegment).Radius - CType(oParallelSegs(1), RadiusSegment).Radius)
            ElseIf oParallelSegs(0).SegmentType = SegmentTypes.Line And
             oParallelSegs(1).SegmentType = SegmentTypes.Line Then
                ' We solve for L1 parallelLine by calculating the distance from this line to the 2nd line.
                Dim oSegs(1) As LineSegment
                oSegs(0) = CType(oParallelSegs(0), LineSegment)
                oSegs(1) = CType(oParallelSegs(1), LineSegment)

                ' A face whose rise or run is within 1/32 is treated as horizontal or
                ' vertical. Only the first face decides this.
                Const smallNumber As Single = 0.03125
                Dim deltaY As Single = oSegs(0).EndY - oSegs(0).StartY
                Dim deltaX As Single = oSegs(0).EndX - oSegs(0).StartX
                If Abs(deltaY) <= smallNumber Then
                    'We have a horizontal line
                    BarWidth = Math.Abs(oSegs(0).EndY - oSegs(1).EndY)
                ElseIf Abs(deltaX) <= smallNumber Then
                    'We have a vertical line
                    BarWidth = Math.Abs(oSegs(0).EndX - oSegs(1).EndX)
                Else
                    Dim m As Single = deltaY / deltaX
                    Dim b As Single = oSegs(0).StartY - (m * oSegs(0).StartX)
                    Dim x1 As Single = oSegs(1).StartY + (oSegs(1).StartX / m)
                    Dim x2 As Single = (x1 - b) / (m + (1 / m))
                    Dim y2 As Single = (m * x2) + b
                    BarWidth = CType(Math.Sqrt((x2 - oSegs(1).StartX) ^ 2 + (y2 - oSegs(1).StartY) ^ 2), Single)
                End If
            End If
        End If

        Return oParallelSegs

    End Function
    ''' <summary>
    ''' Returns a reversed copy and leaves GBBom unchanged. Ends, cut angles, split flags, work
    ''' types and notches all swap sides.
    ''' </summary>
    Private Function FlipGrilleBar(ByRef GBBom As GrilleBarBom) As GrilleBarBom
        Dim I As Integer
        Dim oGB As GrilleBarBom

        'Flip start to end and end to start (except between the grilleBarBom and the real grilleBar)
        ReDim oGB.BarCutAngle(1)
        oGB.BarCutAngle(0) = GBBom.BarCutAngle(1)
        oGB.BarCutAngle(1) = GBBom.BarCutAngle(0)
        oGB.BarThickness = GBBom.BarThickness
        oGB.BarType = GBBom.BarType
        oGB.bEndSplit = GBBom.bStartSplit
        oGB.bStartSplit = GBBom.bEndSplit
        oGB.CenterX = GBBom.CenterX
        oGB.CenterY = GBBom.CenterY

        oGB.EndWorkType.StartW = GBBom.EndWorkType.EndW
        oGB.EndWorkType.EndW = GBBom.EndWorkType.StartW
        oGB.EndX = GBBom.StartX
        oGB.EndY = GBBom.StartY
        oGB.ISRadius = GBBom.ISRadius
        oGB.Length = GBBom.Length
        oGB.NumberOfNotches = GBBom.NumberOfNotches
        oGB.OSRadius = GBBom.OSRadius
        oGB.Quantity = GBBom.Quantity
        oGB.StartX = GBBom.EndX
        oGB.StartY = GBBom.EndY
        'Flip the bar (except between the grilleBarBom and the real grilleBar)
        If Not GBBom.GrilleBar Is Nothing Then
            If GBBom.GrilleBar.GrilleBarType = GrilleBarTypes.Radial Then
                ' Radial bars share the same GrilleBar object. Their draw points and touches
                ' are not swapped.
                oGB.GrilleBar = GBBom.GrilleBar
            Else
                oGB.GrilleBar = New GrilleBar
                oGB.GrilleBar.DrawEndX = GBBom.GrilleBar.DrawStartX
                oGB.GrilleBar.DrawEndY = GBBom.GrilleBar.DrawStartY
                oGB.GrilleBar.DrawStartX = GBBom.GrilleBar.DrawEndX
                oGB.GrilleBar.DrawStartY = GBBom.GrilleBar.DrawEndY
                oGB.GrilleBar.EndTouch = GBBom.GrilleBar.StartTouch
                oGB.GrilleBar.GrilleBarSegments = GBBom.GrilleBar.GrilleBarSegments
                oGB.GrilleBar.GrilleBarSegmentsAirSpace = GBBom.GrilleBar.GrilleBarSegmentsAirSpace
                oGB.GrilleBar.GrilleBarSegmentsForBOM = GBBom.GrilleBar.GrilleBarSegmentsForBOM
                oGB.GrilleBar.GrilleBarSegmentsInternal = GBBom.GrilleBar.GrilleBarSegmentsInternal
                oGB.GrilleBar.GrilleBarType = GBBom.GrilleBar.GrilleBarType
                oGB.GrilleBar.Length = GBBom.GrilleBar.Length
                oGB.GrilleBar.StartTouch = GBBom.GrilleBar.EndTouch
            End If
        End If


        'Flip the Notches
        Dim aNotchLoc(UBound(GBBom.Notches)) As NotchLocation
        Dim dCenterDist As Double
        ' With zero length, the notch array is shared as it is, without being mirrored or
        ' reversed.
        If GBBom.Length = 0 Then
            oGB.Notches = GBBom.Notches
        Else
            For I = 0 To UBound(GBBom.Notches)
                aNotchLoc(I).CutAngle = GBBom.Notches(I).CutAngle
                Select Case GBBom.Notches(I).NotchType
                    Case NotchTypes.FullNotch
                        aNotchLoc(I).NotchType = NotchTypes.FullNotch
                    Case NotchTypes.HalfNotchLeft
                        aNotchLoc(I).NotchType = NotchTypes.HalfNotchRight
                    Case NotchTypes.HalfNotchRight
                        aNotchLoc(I).NotchType = NotchTypes.HalfNotchLeft
                End Select
                aNotchLoc(I).NotchCenterP = New Point
                ' A notch without a center point keeps only its cut angle and swapped type.
                ' Its position fields stay at their defaults.
                If Not GBBom.Notches(I).NotchCenterP Is Nothing Then
                    aNotchLoc(I).NotchCenterP.X = GBBom.EndX - GBBom.Notches(I).NotchCenterP.X - GBBom.StartX
                    aNotchLoc(I).NotchCenterP.Y = GBBom.EndY - GBBom.Notches(I).NotchCenterP.Y - GBBom.StartY

                    aNotchLoc(I).x = aNotchLoc(I).NotchCenterP.X - (GBBom.Notches(I).NotchCenterP.X - GBBom.Notches(I).x)
                    aNotchLoc(I).y = aNotchLoc(I).NotchCenterP.Y - (GBBom.Notches(I).NotchCenterP.Y - GBBom.Notches(I).y)
                    If Not GBBom.BarType = GrilleBarTypes.Radial Then
                        dCenterDist = Math.Sqrt((GBBom.Notches(I).NotchCenterP.X ^ 2) + (GBBom.Notches(I).NotchCenterP.Y ^ 2))
                    End If
                    aNotchLoc(I).Length = GBBom.Length - GBBom.Notches(I).Length - 2.0 * (dCenterDist - GBBom.Notches(I).Length)
                    aNotchLoc(I).NotchWidth = 2 * Abs(Math.Sqrt((aNotchLoc(I).NotchCenterP.X ^ 2) + (aNotchLoc(I).NotchCenterP.Y ^ 2)) - aNotchLoc(I).Length)
                End If
            Next
            ReDim oGB.Notches(UBound(aNotchLoc))
            For I = 0 To UBound(aNotchLoc)
                ' The order is reversed so that notches run from the new start, matching the
                ' swapped ends.
                oGB.Notches(UBound(aNotchLoc) - I) = aNotchLoc(I)
            Next
        End If
        FlipGrilleBar = oGB
    End Function
    ''' <summary>
    ''' Merges matching bars in place. Survivors carry the summed Quantity, and merged entries
    ''' are left with Quantity 0. Every remaining bar then has its notches sorted by length.
    ''' </summary>
    Private Sub CombineLikeBars(ByVal oW As Window, ByRef GBBom() As GrilleBarBom)
        Dim bMatch As Boolean
        Dim I As Integer
        Dim oGB As GrilleBarBom
        Dim K As Integer
        Dim J As Integer
        Dim N As Integer
        Dim L As Integer
        'PR 5772 - 1/20/2011
        'Track down the cause of the 45 Angled clips on the checkrails that need to be perpendicular
        'Issue is occurring where the bars are being combined, so that the side of the checkrail bevel is being 
        'combined along with a different bevel rating.
        'This check fixes that issue
        Dim dTolerance As Single = 1 / 32
        'Loop for the original grillebarbom
        For I = 0 To UBound(GBBom)
            ' Bars already merged into an earlier entry have quantity zero and are left out.
            If GBBom(I).Quantity <= 0 Then Continue For
            'Loop for the grilleBarBom to compare against the original,
            'Only if i <> k
            For K = 0 To UBound(GBBom)
                ' J = 1 compares against a reversed copy, so a bar that only matches end to
                ' end still merges. The flipped copy keeps the same Quantity.
                For J = 0 To 1      'Use the second loop to rotate the grilleBar by 180 to see if it matches for the IMB case
                    If J = 0 Then
                        oGB = GBBom(K)
                    Else
                        oGB = FlipGrilleBar(GBBom(K))
                    End If
                    'Skip if the grilleBar is already used
                    If oGB.Quantity <= 0 Then Continue For

                    'Determine if the grilleBars match again
                    bMatch = False
                    If I <> K Then

                        'Begin trying to match the Bar
                        If Math.Abs(GBBom(I).BarThickness - oGB.BarThickness) <= dTolerance Then
                            ' PerpRequired and PerpSpoked surrounds never merge with each
                            ' other, even when every dimension matches.
                            If Not ((GBBom(I).BarType = GrilleBarTypes.RadiusSurroundPerpRequired And oGB.BarType = GrilleBarTypes.RadiusSurroundPerpSpoked) _
                                Or (GBBom(I).BarType = GrilleBarTypes.RadiusSurroundPerpSpoked And oGB.BarType = GrilleBarTypes.RadiusSurroundPerpRequired)) Then
                                ' Split flags and notch count must match exactly. Length,
                                ' radius and both cut angles need only match within 1/32.
                                If GBBom(I).OSRadius = oGB.OSRadius And (GBBom(I).bStartSplit = oGB.bStartSplit And GBBom(I).bEndSplit = oGB.bEndSplit) AndAlso
                                            GBBom(I).Length + dTolerance > oGB.Length And GBBom(I).Length - dTolerance < oGB.Length AndAlso
                                            GBBom(I).OSRadius + dTolerance > oGB.OSRadius And GBBom(I).OSRadius - dTolerance < oGB.OSRadius AndAlso
                                            GBBom(I).BarCutAngle(0) + dTolerance > oGB.BarCutAngle(0) And GBBom(I).BarCutAngle(0) - dTolerance < oGB.BarCutAngle(0) AndAlso
                                            GBBom(I).BarCutAngle(1) + dTolerance > oGB.BarCutAngle(1) And GBBom(I).BarCutAngle(1) - dTolerance < oGB.BarCutAngle(1) AndAlso
                                            UBound(GBBom(I).Notches) = UBound(oGB.Notches) Then
                                    'If the length/radius & barCutAngles match then start with a positive assumption
                                    bMatch = True

                                    'Now determine if the Notches match
                                    For N = 0 To UBound(GBBom(I).Notches)
                                        If bMatch Then
                                            'Set the false, because the notch can only have one match
                                            bMatch = False
                                            For L = 0 To UBound(oGB.Notches)
                                                If GBBom(I).Notches(N).Length + dTolerance > oGB.Notches(L).Length And
                                                            GBBom(I).Notches(N).Length - dTolerance < oGB.Notches(L).Length AndAlso
                                                            GBBom(I).Notches(N).NotchType = oGB.Notches(L).NotchType Then
                                                    bMatch = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        'Additional requirements
                        'Case of Diamond WithDiamondGrillePattern = "Y"
                        If bMatch And oW.Grillepattern.DisplayName = "Diamond" Then
                            bMatch = False
                            ' Both bars must lie in the same open quadrant, (0, PI/2) or
                            ' (PI/2, PI). Angles of exactly 0, PI/2 or PI never match. The
                            ' angle is read from GBBom(K) on both passes because FlipGrilleBar
                            ' does not carry BarAngle over.
                            If ((0.0 < GBBom(I).BarAngle And GBBom(I).BarAngle < PI / 2 And 0.0 < GBBom(K).BarAngle And GBBom(K).BarAngle < PI / 2) _
                            Or (PI / 2 < GBBom(I).BarAngle And GBBom(I).BarAngle < PI And PI / 2 < GBBom(K).BarAngle And GBBom(K).BarAngle < PI)) Then
                                bMatch = True
                            End If
                        End If

                        'if we match then make 1 of the addons have a quantity of zero so that it will not output
                        If bMatch Then
                            GBBom(I).Quantity = GBBom(I).Quantity + oGB.Quantity
                            ' K is zeroed rather than removed, so the array keeps its size.
                            ' Zero-quantity entries are skipped as both source and target from
                            ' then on.
                            GBBom(K).Quantity = 0
                        End If
                    End If
                Next
            Next

            'Keep the notches in order of length to use the points
            If GBBom(I).Quantity > 0 Then
                Dim notchLoc As NotchLocation
                Dim prevNotchLoc As New NotchLocation
                ' Element 0 stays a default NotchLocation and the sorted notches start at
                ' index 1. Example: lengths 5, 2, 5, 8 give (default, 2, 5, 8), because equal
                ' lengths collapse to one entry.
                Dim longestNotchLoc(0) As NotchLocation
                ' A default notchLoc has the same zero length as prevNotchLoc, so the first
                ' candidate found is always accepted.
                notchLoc = Nothing
                For J = 0 To UBound(GBBom(I).Notches)
                    'Find the next notch that is longer than the previous one
                    For K = 0 To UBound(GBBom(I).Notches)
                        ' Picks the shortest notch that is strictly longer than the last one
                        ' taken. Notches of length zero or less are never picked.
                        If GBBom(I).Notches(K).Length > prevNotchLoc.Length And
                            (GBBom(I).Notches(K).Length < notchLoc.Length Or notchLoc.Length = prevNotchLoc.Length) Then
                            notchLoc = GBBom(I).Notches(K)
                        End If
                    Next
                    'Track the notch
                    If notchLoc.Length > prevNotchLoc.Length Then
                        ReDim Preserve longestNotchLoc(UBound(longestNotchLoc) + 1)
                        longestNotchLoc(UBound(longestNotchLoc)) = notchLoc
                        prevNotchLoc = notchLoc
                    Else
                        Exit For
                    End If
                Next
                GBBom(I).Notches = longestNotchLoc
            End If
        Next
    End Sub
    ''' <summary>
    ''' Cuts GBBom at its first wide-checkrail notch. GBBom keeps the part before the notch, and
    ''' the part after it is appended to SplitGBBoms. Returns True when a cut was made.
    ''' </summary>
    Private Function SplitGrilleBarBOMAtWideCR(ByRef GBBom As GrilleBarBom, ByRef SplitGBBoms() As GrilleBarBom) As Boolean
        SplitGrilleBarBOMAtWideCR = False
        Dim I As Integer
        Dim CRGB As New GrilleBarBom

        'Doing a check to identify wide CR's
        Select Case GBBom.BarType
            ' Only radius-surround bars are split. For all other types this returns False and
            ' leaves both arguments unchanged.
            Case GrilleBarTypes.RadiusSurroundPerpSpoked, GrilleBarTypes.RadiusSurroundPerpRequired, GrilleBarTypes.RadiusSurround
                For K As Integer = 0 To UBound(GBBom.Notches)
                    If GBBom.Notches(K).BarIsWideCheckrail Then
                        ' GrilleBarBom is a structure, so this copies every field, but its
                        ' arrays are still shared with GBBom. The next line clones BarCutAngle
                        ' so that setting CRGB.BarCutAngle(0) leaves the first piece's cut
                        ' angle alone.
                        CRGB = CType(GBBom, GrilleBarBom)
                        If GBBom.BarCutAngle IsNot Nothing Then CRGB.BarCutAngle = CType(GBBom.BarCutAngle.Clone(), Single())
                        CRGB.BarCutAngle(0) = GBBom.Notches(K).CutAngle
                        ' The full notch width is twice the distance from the notch point to
                        ' its center. Example: an offset of (3, 4) gives 10.
                        Dim notchDist As Single = 2 * Math.Sqrt((GBBom.Notches(K).NotchCenterP.X - GBBom.Notches(K).x) ^ 2 +
                                                                (GBBom.Notches(K).NotchCenterP.Y - GBBom.Notches(K).y) ^ 2)
                        ' The remaining piece starts past the far side of the notch. Example:
                        ' 40 - 12 - 10 = 18.
                        CRGB.Length = GBBom.Length - (GBBom.Notches(K).Length) - notchDist
                        ' CRGB.BarAngle is copied from GBBom, so the new start moves along the
                        ' original bar direction.
                        CRGB.StartX = GBBom.Notches(K).x + GBBom.StartX + (notchDist * Math.Cos(CRGB.BarAngle))
                        CRGB.StartY = GBBom.Notches(K).y + GBBom.StartY + (notchDist * Math.Sin(CRGB.BarAngle))
                        CRGB.bStartSplit = True
                        If UBound(GBBom.Notches) > K Then
                            ReDim CRGB.Notches(UBound(GBBom.Notches) - K)
                            For I = 1 To UBound(CRGB.Notches)
                                CRGB.Notches(I).BarIsWideCheckrail = GBBom.Notches(I + K).BarIsWideCheckrail
                                CRGB.Notches(I).CutAngle = GBBom.Notches(I + K).CutAngle
                                ' Notch positions are rebased onto the new start point. Index
                                ' 0 of the new array stays a default NotchLocation.
                                CRGB.Notches(I).x = GBBom.Notches(I + K).x - (CRGB.StartX - GBBom.StartX)
                                CRGB.Notches(I).y = GBBom.Notches(I + K).y - (CRGB.StartY - GBBom.StartY)
                                CRGB.Notches(I).Length = Math.Sqrt((CRGB.Notches(I).x ^ 2) + (CRGB.Notches(I).y ^ 2))
                                CRGB.Notches(I).NotchCenterP = New Point(GBBom.Notches(I + K).NotchCenterP.X - (CRGB.StartX - GBBom.StartX),
                                                                          GBBom.Notches(I + K).NotchCenterP.Y - (CRGB.StartY - GBBom.StartY))
                                CRGB.Notches(I).NotchType = GBBom.Notches(I + K).NotchType
                            Next
                        Else
                            ReDim CRGB.Notches(0)
                        End If

                        'Update the original GBBOM so that it "covers" the other side of the bar, 
                        'starting at the first notch till the last notch on the opposite side.
                        GBBom.BarCutAngle(1) = GBBom.Notches(K).CutAngle
                        GBBom.EndX = GBBom.Notches(K).x + GBBom.StartX
                        GBBom.EndY = GBBom.Notches(K).y + GBBom.StartY
                        GBBom.bEndSplit = True
                        GBBom.Length = GBBom.Notches(K).Length
                        ' When K is 0, this declares an array with upper bound -1, so the
                        ' first piece is left with no notches.
                        Dim notchArray(K - 1) As NotchLocation
                        For I = 0 To K - 1
                            notchArray(I) = GBBom.Notches(I)
                        Next
                        GBBom.Notches = notchArray

                        'Split into two arrays
                        If SplitGBBoms Is Nothing Then
                            ReDim SplitGBBoms(0)
                        Else
                            ReDim Preserve SplitGBBoms(UBound(SplitGBBoms) + 1)
                        End If
                        SplitGBBoms(UBound(SplitGBBoms)) = CRGB
                        SplitGrilleBarBOMAtWideCR = True
                        Exit For
                    End If
                Next
        End Select

        'Call the split on the recently split bar
        If SplitGrilleBarBOMAtWideCR Then
            ' Splits the remaining piece again at its next wide checkrail, until none is left.
            Dim iSplit As Integer = UBound(SplitGBBoms)
            SplitGrilleBarBOMAtWideCR(CRGB, SplitGBBoms)
            SplitGBBoms(iSplit) = CRGB
        End If
    End Function

    Private Function AreSinglesEqual(ByVal sVal1 As Single, ByVal sVal2 As Single, Optional ByVal sTol As Single = 0.0001) As Boolean
        '*******************************************************************************
        'function to see if two singles have same value within tolerance
        '*******************************************************************************
        If Math.Abs(sVal1 - sVal2) < sTol Then
            AreSinglesEqual = True
        Else
            AreSinglesEqual = False
        End If
    End Function
    Private Function CalcLength(ByVal sx1 As Single, ByVal sy1 As Single, ByVal sx2 As Single, ByVal sy2 As Single) As Single
        '*******************************************************************************
        'function to calculate the length between two points
        '*******************************************************************************
        CalcLength = Math.Sqrt((sx1 - sx2) ^ 2 + (sy1 - sy2) ^ 2)
    End Function
    ''' <summary>
    ''' Radial, radius and elliptical-arc bars, and a bar that is Nothing, always return False.
    ''' A tolerance of -1 means half the bar width.
    ''' </summary>
    Private Function IsPointOnBar(ByVal dX As Double, ByVal dY As Double, ByVal oGB As GrilleBar,
                        Optional ByVal dTolerance As Double = -1.0) As Boolean
        Dim bTest As Boolean = False

        If Not oGB Is Nothing Then
            'verify bar not radial or radius or elliptical arc
            If Not _
                (
                    oGB.GrilleBarType = GrilleBarTypes.Radial _
                    OrElse oGB.GrilleBarType = GrilleBarTypes.RadiusBar _
                    OrElse oGB.GrilleBarType = GrilleBarTypes.EllipticalArc
                ) Then
                'If no tolerance passed calculate tolerance as half the distance between lines on bar
                If dTolerance = -1 Then
                    ' GetParallelLines sets the width only when it finds exactly two faces.
                    ' Otherwise dTolerance stays -1 and becomes -0.5, so no point tests as on
                    ' the bar.
                    GetParallelLines(oGB, dTolerance)
                    dTolerance = dTolerance / 2.0
                End If

                'calculate test variables
                Dim sBarLen As Single = CalcLength(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
                Dim sP1Len As Single = CalcLength(oGB.DrawStartX, oGB.DrawStartY, dX, dY)
                Dim sP2Len As Single = CalcLength(oGB.DrawEndX, oGB.DrawEndY, dX, dY)

                'check test length tests to see if point within bar length
                If sP1Len < sBarLen And sP2Len < sBarLen Then
                    Dim snewDist As Single
                    snewDist = Calculate_Perpendicular_Distance(oGB.DrawStartX, oGB.DrawStartY,
                                                                oGB.DrawEndX, oGB.DrawEndY, dX, dY)
                    ' The comparison is strict, so a point exactly at the tolerance is off the
                    ' bar.
                    If snewDist < dTolerance Then bTest = True
                End If
            End If
        End If

        IsPointOnBar = bTest

    End Function
    ''' <summary>
    ''' Used to calculate the slope (m) and y-intercept (b) of a line from two points. 
    ''' The equation of a line is: y = mx + b.
    ''' </summary>
    Private Sub Calculate_m_b(ByVal sStartx As Single, ByVal sStarty As Single, ByVal sEndX As Single, ByVal sEndY As Single, ByRef dM As Double, ByRef dB As Double)
        'Equation of line = y = mx + b
        'Slope of line = (y2 - y1)/(x2 - x1)
        'y = mx + b.  "b" is y intercept

        Try
            ' Coordinates are narrowed to Single here. For a vertical line the Single division
            ' gives infinity or NaN rather than an exception, so dM and dB are not finite.
            dM = (sStarty - sEndY) / (sStartx - sEndX)
            dB = sStarty - (dM * sStartx)
        Catch ex As Exception
        End Try
    End Sub
    Private Function Calculate_Perpendicular_Distance(ByVal dLineStartX As Double, ByVal dLineStartY As Double,
                                              ByVal dLineEndX As Double, ByVal dLineEndY As Double,
                                              ByVal sX As Double, ByVal sY As Double) As Double

        'To use formula, slope and y-intecept must be found.  The equation for the line: y = mx + b.
        Dim dM As Double
        Dim db As Double
        If CSng(dLineStartX) = CSng(dLineEndX) Then
            Return Math.Abs(sX - dLineStartX)
        End If
        Calculate_m_b(dLineStartX, dLineStartY, dLineEndX, dLineEndY, dM, db)

        Dim dDistance As Double
        ' Distance from a point to y = mx + b. Example: m = 0, b = 2 and the point (5, 7) give
        ' 5.
        dDistance = Math.Abs(sY - (dM * sX) - db) / Math.Sqrt(Math.Pow(dM, 2) + 1.0#)

        Return dDistance

    End Function
    Private Function DoLinesInstersect(ByVal oLine1 As LineSegment, ByVal oLine2 As LineSegment, Optional ByRef oP As Point = Nothing) As Boolean
        Dim bLine1Vertical As Boolean
        Dim bLine2Vertical As Boolean

        If Math.Abs(oLine1.StartX - oLine1.EndX) < 0.0001 Then bLine1Vertical = True
        If Math.Abs(oLine2.StartX - oLine2.EndX) < 0.0001 Then bLine2Vertical = True

        'bug 7410
        'Modified to return false when both are vertical/parallel lines.
        If bLine1Vertical And bLine2Vertical Then
            Return False
        End If

        'If either line 1 or 2 are vertical then use this point
        If bLine1Vertical Or bLine2Vertical Then
            Dim oLineH As LineSegment
            Dim oLineV As LineSegment
            If bLine1Vertical Then
                oLineV = oLine1
                oLineH = oLine2
            Else
                oLineV = oLine2
                oLineH = oLine1
            End If

            'Calculate the Slope and Y intercept
            Dim dBV As Double
            Dim dMV As Double
            Calculate_m_b(oLineH.StartX, oLineH.StartY, oLineH.EndX, oLineH.EndY, dMV, dBV)

            'Calculate the x and y values for the corresponding Vertical line segment
            oP = New Point(oLineV.StartX, dMV * oLineV.StartX + dBV)
        Else
            Dim dM1, dB1, dM2, dB2 As Double
            Calculate_m_b(oLine1.StartX, oLine1.StartY, oLine1.EndX, oLine1.EndY, dM1, dB1)
            Calculate_m_b(oLine2.StartX, oLine2.StartY, oLine2.EndX, oLine2.EndY, dM2, dB2)
            If dM1 = dM2 Then Return False
            Dim dXI As Double = (dB2 - dB1) / (dM1 - dM2)
            oP = New Point(dXI, dM1 * dXI + dB1)
        End If

        'if no x or y has been found then the lines do not intersect at allow
        If Not oP Is Nothing Then
            If IsPointOnLine(oLine1, oP) And IsPointOnLine(oLine2, oP) Then
                'Keep point
            Else
                ' oP is cleared when either check fails, so a caller never receives a point
                ' with a False result.
                oP = Nothing
            End If
        End If

        If Not oP Is Nothing Then Return True

        Return False

    End Function

#End Region

End Class
