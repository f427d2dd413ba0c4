' Geometry helpers for a grille bar bill of materials: measuring a bar's width from its edge
' segments, reversing a bar's direction, merging matching bars into one quantity, splitting bars
' at wide checkrail notches, and testing whether points lie on bars or arcs. GetParallelLines
' gives a width to its callers, and IsPointOnBar uses half of that width as its hit tolerance
' together with Calculate_Perpendicular_Distance and Calculate_m_b. CombineLikeBars compares each
' bar both as stored and as reversed by FlipGrilleBar, adds quantities into the first match and
' zeroes the bar it absorbed. SplitGrilleBarBOMAtWideCR calls itself on each new tail piece and
' appends every piece to one shared array. DrawGrilleDimensions fills in undefined glass shapes
' before running CalcGrilleBom in dimension-drawing mode.
Imports System.Math
Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Collects the bar edges that run along the bar: lines within about one degree of the bar
    ''' angle (also tested one full turn lower), reversed copies of lines pointing the opposite way,
    ''' and arcs centred on the bar's centre. BarWidth is written only when exactly two edges are
    ''' found. With any other count, or one line and one arc, the caller's value stays as it was.
    ''' </summary>
    Private Function GetParallelLines(ByVal oGB As WeltaRia.GrilleBar, ByRef BarWidth As Single) As WeltaRia.SegmentList
        Dim dBarAngle As Double
        Dim noValue As Double
        Dim oLine As WeltaRia.LineSegment
        Dim oLine2 As WeltaRia.LineSegment
        Dim oRadSegment As WeltaRia.RadiusSegment
        Dim oSegment As WeltaRia.ISegment
        Dim oParallelLines As New WeltaRia.SegmentList
        Dim nRadSeg As WeltaRia.RadiusSegment
        Dim TOLERANCE As Double = 0.017453292519943295  ' +/- 1 degree
        If oGB.GrilleBarType <> WeltaRia.GrilleBarTypes.CrossRail Then
            dBarAngle = GetAngle(oGB)
        End If

        For Each oSegment In oGB.GrilleBarSegments
            If oSegment.SegmentType = WeltaRia.SegmentTypes.Line And oGB.GrilleBarType <> WeltaRia.GrilleBarTypes.CrossRail Then
                oLine = oSegment
                noValue = GetAngle(oLine)
                ' And binds tighter than Or, so this reads as (match at noValue) Or (match at
                ' noValue - 2π). For example, bar angle 0.5 and line angle 0.5 + 2π - 0.01 pass
                ' through the second test.
                If (((noValue + TOLERANCE) > dBarAngle) And _
                   (noValue - TOLERANCE) < dBarAngle) Or _
                   (((noValue - 2 * PI) + TOLERANCE) > dBarAngle) And _
                   ((noValue - 2 * PI) - TOLERANCE) < dBarAngle Then
                    oParallelLines.Add(oLine)
                ElseIf (((noValue + (PI)) + TOLERANCE) > dBarAngle) And _
                       ((noValue + (PI)) - TOLERANCE) < dBarAngle Then
                    ' A line pointing the other way (angle shifted by ±π) is added as a new
                    ' segment with its ends swapped, so every collected line points the same way
                    ' as the bar and the source segment is left as it is.
                    oLine2 = New LineSegment
                    oLine2.StartX = oLine.EndX
                    oLine2.StartY = oLine.EndY
                    oLine2.EndX = oLine.StartX
                    oLine2.EndY = oLine.StartY
                    oParallelLines.Add(oLine2)
                ElseIf (((noValue - PI) + TOLERANCE) > dBarAngle) And _
                       ((noValue - PI) - TOLERANCE) < dBarAngle Then
                    oLine2 = New LineSegment
                    oLine2.StartX = oLine.EndX
                    oLine2.StartY = oLine.EndY
                    oLine2.EndX = oLine.StartX
                    oLine2.EndY = oLine.StartY
                    oParallelLines.Add(oLine2)
                End If
            ElseIf oSegment.SegmentType = WeltaRia.SegmentTypes.Arc Then
                oRadSegment = oSegment
                ' compare the centers within the tolerance
                If (oRadSegment.CenterX + TOLERANCE) > oGB.CenterX And (oRadSegment.CenterX - TOLERANCE) < (oGB.CenterX) And (oRadSegment.CenterY + TOLERANCE) > oGB.CenterY And (oRadSegment.CenterY - TOLERANCE) < (oGB.CenterY) Then
                    ' EndAngle acts as the arc's sweep. A negative sweep is rewritten as the same
                    ' arc drawn counterclockwise: start 1.0 with sweep -0.4 becomes start 0.6 with
                    ' sweep 0.4.
                    If oRadSegment.EndAngle > 0 Then
                        oParallelLines.Add(oRadSegment)
                    Else
                        nRadSeg = New WeltaRia.RadiusSegment
                        nRadSeg.CenterX = oRadSegment.CenterX
                        nRadSeg.CenterY = oRadSegment.CenterY
                        nRadSeg.EndAngle = Abs(oRadSegment.EndAngle)
                        nRadSeg.Radius = oRadSegment.Radius
                        nRadSeg.SegmentType = WeltaRia.SegmentTypes.Arc
                        nRadSeg.StartAngle = oRadSegment.StartAngle - nRadSeg.EndAngle
                        oParallelLines.Add(nRadSeg)

                    End If

                End If

            End If
        Next
        ' For two arcs the width is the difference of their radii, e.g. 10.5 and 10 give 0.5. For
        ' two lines, a near-horizontal first line (rise ≤ 1/32) uses the difference of the end Ys,
        ' a near-vertical one the difference of the end Xs, and any other slope the perpendicular
        ' distance.
        If oParallelLines.Count = 2 Then
            If oParallelLines(0).SegmentType = WeltaRia.SegmentTypes.Arc And _
               oParallelLines(1).SegmentType = WeltaRia.SegmentTypes.Arc Then
                BarWidth = Abs(CType(oParallelLines(0), WeltaRia.RadiusSegment).Radius - _
                    CType(oParallelLines(1), WeltaRia.RadiusSegment).Radius)
            ElseIf oParallelLines(0).SegmentType = WeltaRia.SegmentTypes.Line And _
               oParallelLines(1).SegmentType = WeltaRia.SegmentTypes.Line Then
                Dim PLLine(1) As WeltaRia.LineSegment
                Dim dswitch As Single
                Dim dSlope As Single
                Dim dIntercept As Single
                Dim dX As Single
                Dim dAngleOfLine As Single
                PLLine(0) = oParallelLines(0)
                PLLine(1) = oParallelLines(1)
                If Abs(PLLine(0).EndY - PLLine(0).StartY) <= 0.03125 Then
                    BarWidth = Abs(PLLine(0).EndY - PLLine(1).EndY)
                ElseIf Abs(PLLine(0).EndX - PLLine(0).StartX) <= 0.03125 Then
                    BarWidth = Abs(PLLine(0).EndX - PLLine(1).EndX)
                Else
                    dSlope = (PLLine(0).EndY - PLLine(0).StartY) / (PLLine(0).EndX - PLLine(0).StartX)
                    ' The intercept is found from the slope and the first line's start: b = y1 -
                    ' m*x1.
                    dIntercept = PLLine(0).StartY - (dSlope * PLLine(0).StartX)
                    dswitch = PLLine(1).StartY + (PLLine(1).StartX / dSlope)
                    dX = (dswitch - dIntercept) / (dSlope + (1 / dSlope))
                    dAngleOfLine = (dSlope * dX) + dIntercept
                    BarWidth = Sqrt(Pow(dX - PLLine(1).StartX, 2) + Pow(dAngleOfLine - PLLine(1).StartY, 2))
                End If
            End If
        End If
        Return oParallelLines

    End Function

    ''' <summary>
    ''' Returns a new GrilleBarBom for the same bar traversed from the other end. Start and end
    ''' points, cut angles, split flags, end work types and touch flags swap, left and right half
    ''' notches swap, and notch positions are measured again from the new start. GBBom's own fields
    ''' are only read.
    ''' </summary>
    Private Function FlipGrilleBar(ByRef GBBom As GrilleBarBom) As GrilleBarBom
        Dim nGB As New GrilleBarBom
        Dim nNL As NotchLocation
        Dim allNotchLocations As New List(Of NotchLocation)
        ' A fresh two-slot array, so the reversed cut angles are not written into the source bar's
        ' array.
        nGB.BarCutAngle = New Single(1) {}
        nGB.BarCutAngle(0) = GBBom.BarCutAngle(1)
        nGB.BarCutAngle(1) = GBBom.BarCutAngle(0)
        nGB.BarThickness = GBBom.BarThickness
        nGB.BarType = GBBom.BarType
        nGB.bEndSplit = GBBom.bStartSplit
        nGB.bStartSplit = GBBom.bEndSplit
        nGB.CenterX = GBBom.CenterX
        nGB.CenterY = GBBom.CenterY
        nGB.EndWorkType.StartW = GBBom.EndWorkType.EndW
        nGB.EndWorkType.EndW = GBBom.EndWorkType.StartW
        nGB.EndX = GBBom.StartX
        nGB.EndY = GBBom.StartY
        nGB.ISRadius = GBBom.ISRadius
        nGB.Length = GBBom.Length
        nGB.NumberOfNotches = GBBom.NumberOfNotches
        nGB.OSRadius = GBBom.OSRadius
        nGB.Quantity = GBBom.Quantity
        nGB.StartX = GBBom.EndX
        nGB.StartY = GBBom.EndY

        If Not GBBom.GrilleBar Is Nothing Then
            ' A cross rail's GrilleBar is reused as it is. Any other bar type gets a new GrilleBar
            ' with swapped draw points and touch flags and the same segment lists.
            If GBBom.GrilleBar.GrilleBarType = GrilleBarTypes.CrossRail Then
                nGB.GrilleBar = GBBom.GrilleBar
            Else
                nGB.GrilleBar = New WeltaRia.GrilleBar
                nGB.GrilleBar.DrawEndX = GBBom.GrilleBar.DrawStartX
                nGB.GrilleBar.DrawEndY = GBBom.GrilleBar.DrawStartY
                nGB.GrilleBar.DrawStartX = GBBom.GrilleBar.DrawEndX
                nGB.GrilleBar.DrawStartY = GBBom.GrilleBar.DrawEndY
                nGB.GrilleBar.EndTouch = GBBom.GrilleBar.StartTouch
                nGB.GrilleBar.GrilleBarSegments = GBBom.GrilleBar.GrilleBarSegments
                nGB.GrilleBar.GrilleBarSegmentsAirSpace = GBBom.GrilleBar.GrilleBarSegmentsAirSpace
                nGB.GrilleBar.GrilleBarSegmentsForBOM = GBBom.GrilleBar.GrilleBarSegmentsForBOM
                nGB.GrilleBar.GrilleBarSegmentsInternal = GBBom.GrilleBar.GrilleBarSegmentsInternal
                nGB.GrilleBar.GrilleBarType = GBBom.GrilleBar.GrilleBarType
                nGB.GrilleBar.Length = GBBom.GrilleBar.Length
                nGB.GrilleBar.StartTouch = GBBom.GrilleBar.EndTouch
            End If

        End If

        ' A zero-length bar keeps the source's notch list without re-measuring it.
        If GBBom.Length = 0 Then
            nGB.Notches = GBBom.Notches
        Else
            Dim i As Integer
            Dim dDistFromStart As Double
            For i = 0 To GBBom.Notches.Count - 1
                nNL = New NotchLocation
                nNL.CutAngle = GBBom.Notches(i).CutAngle
                ' A notch type other than these three is left at the new NotchLocation's default.
                Select Case GBBom.Notches(i).NotchType
                    Case NotchTypes.FullNotch
                        nNL.NotchType = NotchTypes.FullNotch
                    Case NotchTypes.HalfNotchLeft
                        nNL.NotchType = NotchTypes.HalfNotchRight
                    Case NotchTypes.HalfNotchRight
                        nNL.NotchType = NotchTypes.HalfNotchLeft
                End Select
                ' A notch with no centre point is still added, with a fresh centre and default
                ' lengths.
                nNL.NotchCenterP = New WeltaRia.Point
                If Not GBBom.Notches(i).NotchCenterP Is Nothing Then
                    ' Mirrors the notch centre about the bar. For a bar from (0,0) to (10,0), a
                    ' centre at x = 3 becomes 10 - 3 - 0 = 7.
                    nNL.NotchCenterP.X = (GBBom.EndX - GBBom.Notches(i).NotchCenterP.X) - GBBom.StartX
                    nNL.NotchCenterP.Y = (GBBom.EndY - GBBom.Notches(i).NotchCenterP.Y) - GBBom.StartY
                    ' Keeps the notch point at the same offset from its centre as in the source
                    ' notch.
                    nNL.x = nNL.NotchCenterP.X - (GBBom.Notches(i).NotchCenterP.X - GBBom.Notches(i).x)
                    nNL.y = nNL.NotchCenterP.Y - (GBBom.Notches(i).NotchCenterP.Y - GBBom.Notches(i).y)
                    If GBBom.BarType <> GrilleBarTypes.CrossRail Then
                        ' Distance from the origin to the source notch centre. For cross rails it
                        ' is not recomputed, so the value left by an earlier notch (or 0) is used.
                        dDistFromStart = Sqrt(GBBom.Notches(i).NotchCenterP.X ^ 2 + _
                                              GBBom.Notches(i).NotchCenterP.Y ^ 2)
                    End If
                    ' The source notch spans from Length to 2·dist - Length, so the mirrored near
                    ' edge is L minus that far edge. With L = 10, Length = 2 and dist = 3 the
                    ' result is 10 - 2 - 2 = 6.
                    nNL.Length = GBBom.Length - (GBBom.Notches(i).Length) - (2 * (dDistFromStart - GBBom.Notches(i).Length))
                    ' Notch width is twice the gap between the new centre's distance and the new
                    ' near edge. In the example, centre 7 and edge 6 give 2.
                    nNL.NotchWidth = 2 * (Abs((Sqrt(nNL.NotchCenterP.X ^ 2 + nNL.NotchCenterP.Y ^ 2) - nNL.Length)))
                End If
                allNotchLocations.Add(nNL)
            Next

            For i = 0 To allNotchLocations.Count - 1
                nNL = allNotchLocations.Item(i)
                nGB.Notches.Add(nNL)
            Next
        End If
        Return nGB
    End Function

    ''' <summary>
    ''' For each bar that still has a quantity, looks for other bars with a quantity that match it
    ''' either as stored or reversed. A match needs close thickness, compatible types, the same
    ''' outside radius and split flags, length and both cut angles within 1/32, and the same notch
    ''' count with matching notch lengths and types. The quantity of a match is added to the first
    ''' bar and the match's quantity is set to 0. Then each surviving bar's notch list is rebuilt in
    ''' ascending length.
    ''' </summary>
    Private Sub CombineLikeBars(ByVal oW As WeltaRia.Window, ByRef GBBom() As GrilleBarBom)
        Dim bResults As Boolean
        Dim i As Integer
        Dim nGB As New GrilleBarBom
        Dim X As Integer
        Dim l As Integer
        Dim TOLERANCE As Single = 0.03125
        For X = 0 To UBound(GBBom)
            If GBBom(X).Quantity > 0 Then
                For l = 0 To UBound(GBBom)
                    ' i = 0 compares bar l as stored and i = 1 compares its reversed copy, so a
                    ' bar drawn the other way still matches. If bar l was absorbed at i = 0, its
                    ' reversed copy carries quantity 0 and is skipped, so it is never counted
                    ' twice.
                    For i = 0 To 1
                        If i = 0 Then
                            nGB = GBBom(l)
                        Else
                            nGB = FlipGrilleBar(GBBom(l))
                        End If
                        If nGB.Quantity > 0 Then
                            bResults = False
                            If X <> l Then
                                If Abs(GBBom(X).BarThickness - nGB.BarThickness) <= 0.03125 Then
                                    ' Arched bars and muntin bars never combine with each other.
                                    ' Any other pair of types continues to the remaining tests.
                                    If Not (((GBBom(X).BarType = GrilleBarTypes.ArchedBar And nGB.BarType = GrilleBarTypes.MuntinBar) Or (GBBom(X).BarType = GrilleBarTypes.MuntinBar And nGB.BarType = GrilleBarTypes.ArchedBar))) Then
                                        If GBBom(X).OSRadius = nGB.OSRadius And _
                                            GBBom(X).bStartSplit = nGB.bStartSplit And GBBom(X).bEndSplit = nGB.bEndSplit Then
                                            If (GBBom(X).Length + TOLERANCE) > nGB.Length And (GBBom(X).Length - TOLERANCE) < nGB.Length Then
                                                If (GBBom(X).OSRadius + TOLERANCE) > nGB.OSRadius And (GBBom(X).OSRadius - TOLERANCE) < nGB.OSRadius Then
                                                    If (GBBom(X).BarCutAngle(0) + TOLERANCE) > nGB.BarCutAngle(0) And (GBBom(X).BarCutAngle(0) - TOLERANCE) < nGB.BarCutAngle(0) Then
                                                        If (GBBom(X).BarCutAngle(1) + TOLERANCE) > nGB.BarCutAngle(1) And (GBBom(X).BarCutAngle(1) - TOLERANCE) < nGB.BarCutAngle(1) Then
                                                            ' Notch counts must be equal. Below, each notch of
                                                            ' bar X must find some notch of the same type within
                                                            ' 1/32 in length, and two notches of X may match the
                                                            ' same notch of the other bar.
                                                            If GBBom(X).Notches.Count - 1 = nGB.Notches.Count - 1 Then
                                                                bResults = True
                                                                Dim z As Integer
                                                                For z = 0 To GBBom(X).Notches.Count - 1
                                                                    If bResults = True Then
                                                                        bResults = False
                                                                        Dim j As Integer
                                                                        For j = 0 To nGB.Notches.Count - 1
                                                                            If (GBBom(X).Notches(z).Length + TOLERANCE) > nGB.Notches(j).Length And (GBBom(X).Notches(z).Length - TOLERANCE) < nGB.Notches(j).Length Then
                                                                                If GBBom(X).Notches(z).NotchType = nGB.Notches(j).NotchType Then
                                                                                    bResults = True
                                                                                    Exit For
                                                                                End If
                                                                            End If
                                                                        Next
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' In the Diamond pattern a match also needs both bars' BarAngle
                                ' strictly inside the same range, (0, π/2) or (π/2, π). An angle
                                ' of exactly 0, π/2 or π never combines. The test reads bar l's
                                ' stored angle, not the reversed copy's.
                                If bResults = True And oW.Grillepattern.DisplayName = "Diamond" Then
                                    bResults = False
                                    If ((0 < GBBom(X).BarAngle And GBBom(X).BarAngle < PI / 2.0) And _
                                        (0 < GBBom(l).BarAngle And GBBom(l).BarAngle < PI / 2.0)) Or _
                                        (((PI / 2.0) < GBBom(X).BarAngle And GBBom(X).BarAngle < PI) And _
                                        ((PI / 2.0) < GBBom(l).BarAngle And GBBom(l).BarAngle < PI)) Then
                                        bResults = True
                                    End If
                                End If
                                If bResults = True Then
                                    ' Bar l drops to 0, so the outer loop later skips it and no
                                    ' other bar can absorb it again.
                                    GBBom(X).Quantity = GBBom(X).Quantity + nGB.Quantity
                                    GBBom(l).Quantity = 0
                                End If
                            End If
                        End If
                    Next
                Next
            End If
            ' The new list starts with a default NotchLocation, then adds the stored notches in
            ' ascending length, taking each time the first notch whose length is the smallest one
            ' greater than the last added. Equal lengths collapse into one entry: lengths 5, 2, 5,
            ' 8 give the placeholder, 2, the first 5, then 8. Notches no longer than the
            ' placeholder are dropped.
            If GBBom(X).Quantity > 0 Then 'sort out notches shorter than first notch
                Dim allNotchLocations As New List(Of NotchLocation)
                Dim cNL As New NotchLocation
                Dim pNL As New NotchLocation
                Dim nNL As New NotchLocation()
                allNotchLocations.Add(nNL)
                Dim j As Integer
                Dim z As Integer
                For j = 0 To GBBom(X).Notches.Count - 1
                    For z = 0 To GBBom(X).Notches.Count - 1
                        If GBBom(X).Notches(z).Length > pNL.Length And (GBBom(X).Notches(z).Length < cNL.Length Or cNL.Length = pNL.Length) Then
                            cNL = GBBom(X).Notches(z)
                        End If
                    Next
                    If cNL.Length > pNL.Length Then
                        allNotchLocations.Add(cNL)
                        pNL = cNL
                    Else
                        Exit For
                    End If
                Next
                GBBom(X).Notches = allNotchLocations
            End If
        Next
    End Sub

    ''' <summary>
    ''' For arched, muntin and custom curved bars, cuts the bar at its first wide-checkrail notch.
    ''' GBBom is shortened to end at the notch and keeps only the notches before it. The part beyond
    ''' the notch width becomes a new bar appended to SplitGBBoms. The function then calls itself on
    ''' that new bar, which is updated in place inside the array. Returns True when the first cut
    ''' was made, whatever the inner calls return.
    ''' </summary>
    Private Function SplitGrilleBarBOMAtWideCR(ByRef GBBom As GrilleBarBom, ByRef SplitGBBoms() As GrilleBarBom) As Boolean
        Dim nGBBom As New GrilleBarBom
        Dim i As Integer
        Dim j As Integer
        Dim dWidthOfNotch As Single
        Dim nNL As NotchLocation

        SplitGrilleBarBOMAtWideCR = False
        Select Case GBBom.BarType
            Case GrilleBarTypes.ArchedBar, GrilleBarTypes.MuntinBar, grillebartypes.customcurvedbar
                For i = 0 To GBBom.Notches.Count - 1
                    If GBBom.Notches(i).BarIsWideCheckrail = True Then
                        ' GrilleBarBom is a class, so the piece after the notch is a new bar that copies
                        ' this one's fields, with its own cut angles and notches.
                        nGBBom.BarAngle = GBBom.BarAngle
                        nGBBom.BarCutAngle = CType(GBBom.BarCutAngle.Clone(), Single())
                        nGBBom.BarIsWideCheckrail = GBBom.BarIsWideCheckrail
                        nGBBom.BarThickness = GBBom.BarThickness
                        nGBBom.BarType = GBBom.BarType
                        nGBBom.BarType_Radius = GBBom.BarType_Radius
                        nGBBom.bEndSplit = GBBom.bEndSplit
                        nGBBom.CenterX = GBBom.CenterX
                        nGBBom.CenterY = GBBom.CenterY
                        nGBBom.EndWorkType = GBBom.EndWorkType
                        nGBBom.EndX = GBBom.EndX
                        nGBBom.EndY = GBBom.EndY
                        nGBBom.GrilleBar = GBBom.GrilleBar
                        nGBBom.ISRadius = GBBom.ISRadius
                        nGBBom.NumberOfNotches = GBBom.NumberOfNotches
                        nGBBom.OSRadius = GBBom.OSRadius
                        nGBBom.Quantity = GBBom.Quantity
                        nGBBom.BarCutAngle(0) = GBBom.Notches(i).CutAngle
                        ' The notch width is twice the distance from the notch point to its
                        ' centre. A point 0.5 from the centre gives a width of 1.
                        dWidthOfNotch = 2 * (Sqrt((GBBom.Notches(i).NotchCenterP.X - GBBom.Notches(i).x) ^ 2 + _
                                            (GBBom.Notches(i).NotchCenterP.Y - GBBom.Notches(i).y) ^ 2))
                        ' With L = 40, a notch at length 15 and width 1, the remaining piece is 40
                        ' - 15 - 1 = 24 long.
                        nGBBom.Length = GBBom.Length - GBBom.Notches(i).Length - dWidthOfNotch
                        ' Notch x and y are offsets from the bar start. The new start is moved
                        ' past the notch by its width along BarAngle.
                        nGBBom.StartX = GBBom.Notches(i).x + GBBom.StartX + (dWidthOfNotch * Cos(nGBBom.BarAngle))
                        nGBBom.StartY = GBBom.Notches(i).y + GBBom.StartY + (dWidthOfNotch * Sin(nGBBom.BarAngle))
                        nGBBom.bStartSplit = True
                        ' Each later notch is moved to the new start's frame, and its Length is
                        ' the distance from that start to the notch point.
                        If GBBom.Notches.Count - 1 > i Then
                            For j = 1 To (GBBom.Notches.Count - 1 - i)
                                nNL = New NotchLocation
                                nNL.BarIsWideCheckrail = GBBom.Notches(j + i).BarIsWideCheckrail
                                nNL.CutAngle = GBBom.Notches(j + i).CutAngle
                                nNL.x = GBBom.Notches(j + i).x - (nGBBom.StartX - GBBom.StartX)
                                nNL.y = GBBom.Notches(j + i).y - (nGBBom.StartY - GBBom.StartY)
                                nNL.Length = Sqrt(nNL.x ^ 2 + nNL.y ^ 2)
                                nNL.NotchCenterP = New WeltaRia.Point((GBBom.Notches(j + i).NotchCenterP.X - (nGBBom.StartX - GBBom.StartX)), _
                                                                              (GBBom.Notches(j + i).NotchCenterP.Y - (nGBBom.StartY - GBBom.StartY)))
                                nNL.NotchType = GBBom.Notches(j + i).NotchType
                                nGBBom.Notches.Add(nNL)
                            Next
                        Else
                            ' When nothing follows the cut notch, the new piece gets one default
                            ' NotchLocation.
                            nGBBom.Notches.Add(New NotchLocation)
                        End If
                        ' The original bar now ends at the notch. Both pieces take the notch's cut
                        ' angle at the cut, and the original keeps its start cut angle.
                        GBBom.BarCutAngle(1) = GBBom.Notches(i).CutAngle
                        GBBom.EndX = GBBom.Notches(i).x + GBBom.StartX
                        GBBom.EndY = GBBom.Notches(i).y + GBBom.StartY
                        GBBom.bEndSplit = True
                        GBBom.Length = GBBom.Notches(i).Length
                        Dim TmpNotches As New List(Of NotchLocation)
                        ' Keeps only the notches before index i, so the wide notch and everything
                        ' after it leave the original bar.
                        For j = 0 To i - 1
                            TmpNotches.Add(GBBom.Notches(j))
                        Next
                        GBBom.Notches = TmpNotches
                        ' SplitGBBoms is Nothing on the first split. After that, each split adds
                        ' one slot at the end.
                        If SplitGBBoms Is Nothing Then
                            ReDim SplitGBBoms(0)
                        Else
                            ReDim Preserve SplitGBBoms(UBound(SplitGBBoms) + 1)
                        End If
                        SplitGBBoms(UBound(SplitGBBoms)) = nGBBom
                        SplitGrilleBarBOMAtWideCR = True
                        Exit For
                    End If
                Next
        End Select
        ' The new piece may hold more wide-checkrail notches, so it is split again. A bar with
        ' none makes this inner call return False and stop.
        If SplitGrilleBarBOMAtWideCR = True Then SplitGrilleBarBOMAtWideCR(nGBBom, SplitGBBoms)
    End Function

    ''' <summary>
    ''' A strict comparison: 1.0 and 1.002 are unequal at the default tolerance of 0.001.
    ''' </summary>
    Private Function AreSinglesEqual(ByVal sVal1 As Single, ByVal sVal2 As Single, Optional ByVal sTol As Single = 0.001) As Boolean
        If System.Math.Abs(sVal1 - sVal2) < sTol Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Euclidean distance, computed as a Double and narrowed to Single on return.
    ''' </summary>
    Private Function CalcLength(ByVal sx1 As Single, ByVal sy1 As Single, ByVal sx2 As Single, ByVal sy2 As Single) As Single
        Return Math.Sqrt((sx1 - sx2) ^ 2 + (sy1 - sy2) ^ 2)
    End Function

    ''' <summary>
    ''' True only when the point lies between the bar's draw ends and within the tolerance of the
    ''' line through them. Cross rails, movable yard-sash muntins, snap-in muntins and a Nothing bar
    ''' leave the function early with the default False.
    ''' </summary>
    Private Function IsPointOnBar(ByVal dX As Double, ByVal dY As Double, ByVal oGB As WeltaRia.GrilleBar, Optional ByVal dTolerance As Double = -1) As Boolean
        Dim bResults As Boolean = False
        If oGB Is Nothing Then Exit Function
        If oGB.GrilleBarType = WeltaRia.GrilleBarTypes.CrossRail Then Exit Function
        If oGB.GrilleBarType = GrilleBarTypes.Muntin_Movable_YardSash OrElse oGB.GrilleBarType = GrilleBarTypes.SnapInMuntinBar Then Exit Function 'Enable selecting the Sash Bar (Line Bar), or Physical Snap-in Muntin Bar for copy
        Dim dLength As Single
        Dim dDistStartOfBar As Single
        Dim dDistEndOfBar As Single
        Dim dDistPoint As Single


        ' -1 means use half the bar width. dTolerance is a Double passed to a ByRef Single, so VB
        ' converts it on the way in and out. If GetParallelLines finds no width, the value stays
        ' -1, the tolerance becomes -0.5 and no point passes.
        If dTolerance = -1 Then
            GetParallelLines(oGB, dTolerance)
            dTolerance = dTolerance / 2
        End If

        dLength = CalcLength(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
        dDistStartOfBar = CalcLength(oGB.DrawStartX, oGB.DrawStartY, dX, dY)
        dDistEndOfBar = CalcLength(oGB.DrawEndX, oGB.DrawEndY, dX, dY)

        ' A point must be closer than the bar length to both ends. For bar (0,0)-(10,0), point
        ' (10.5,0) fails because it is 10.5 from the start, while (5,3) passes and is then tested
        ' at distance 3.
        If dDistStartOfBar < dLength And dDistEndOfBar < dLength Then
            dDistPoint = Calculate_Perpendicular_Distance(oGB.DrawStartX, oGB.DrawStartY, _
                                              oGB.DrawEndX, oGB.DrawEndY, _
                                              dX, dY)
            If dDistPoint < dTolerance Then
                bResults = True
            End If
        End If
        Return bResults
    End Function

    ''' <summary>
    ''' The arguments are Singles, so Double callers lose precision here.
    ''' Calculate_Perpendicular_Distance handles equal X values before it calls this, so this sub is
    ''' not reached for vertical lines.
    ''' </summary>
    Private Sub Calculate_m_b(ByVal sStartx As Single, ByVal sStarty As Single, _
                              ByVal sEndX As Single, ByVal sEndY As Single, _
                              ByRef dM As Double, ByRef dB As Double)
        'm = change in y/Change in x
        'b = y-(m*x)
        Try
            dM = (sStarty - sEndY) / (sStartx - sEndX)
            dB = (sStarty - (dM * sStartx))
        Catch ex As Exception

        End Try
    End Sub

    Private Function Calculate_Perpendicular_Distance(ByVal dLineStartX As Double, ByVal dLineStartY As Double, _
                                                        ByVal dLineEndX As Double, ByVal dLineEndY As Double, _
                                                        ByVal sX As Double, ByVal sY As Double) As Double
        'To solve for D do the following steps.
        '1. Solve for M and B given the two point of the line L1.
        '2. Take products from step 1 and solve for the distance from the point P2 (sX,sY)
        Dim dDist As Double
        Dim dm As Double
        Dim dB As Double
        ' Vertical line: the distance is only the horizontal gap. The test compares X values
        ' rounded to Single.
        If CSng(dLineStartX) = CSng(dLineEndX) Then
            Return Abs(sX - dLineStartX)
        End If
        Call Calculate_m_b(dLineStartX, dLineStartY, _
                           dLineEndX, dLineEndY, _
                           dm, dB)
        ' Point-to-line distance |y - m·x - b| / √(m² + 1). For the line y = x and the point
        ' (0,2): |2| / √2 ≈ 1.414.
        dDist = Abs(sY - (dm * sX) - dB) / Sqrt((dm ^ 2) + 1)
        Return dDist
    End Function

    ''' <summary>
    ''' Finds where arc 0 meets arc 1. With the same centre it returns arc 0's start. Otherwise it
    ''' tries up to three angle offsets, looking for arc 0 ending where arc 1 starts (that end
    ''' point), arc 1 ending where arc 0 starts (arc 0's start), or else where the two circles
    ''' intersect. oPoint2 is written only in the intersection case.
    ''' </summary>
    Private Sub GetAllRadiusRadiusConnectionPoints(ByVal oRSeg0 As WeltaRia.RadiusSegment, _
                                             ByVal oRSeg1 As WeltaRia.RadiusSegment, _
                                             ByRef oPoint As WeltaRia.Point, ByRef oPoint2 As WeltaRia.Point)
        Dim dDistanceFromRadCenters As Double
        Dim dAngleOfLineBetweenCenters As Double
        Dim i As Integer
        Dim dRadSegStartAngle As Double
        Dim dRadSeg1StartAngle As Double
        oPoint = New WeltaRia.Point
        If oRSeg0.CenterX = oRSeg1.CenterX And oRSeg0.CenterY = oRSeg1.CenterY Then
            oPoint.X = oRSeg0.CenterX + (oRSeg0.Radius * Cos(oRSeg0.StartAngle))
            oPoint.Y = oRSeg0.CenterY + (oRSeg0.Radius * Sin(oRSeg0.StartAngle))
        Else
            ' i = 1 adds a full turn to arc 0's start and i = 2 adds one to arc 1's start, so
            ' end-to-start meetings across the 0/2π boundary are found.
            For i = 0 To 2
                If i = 1 Then
                    dRadSegStartAngle = oRSeg0.StartAngle + (PI * 2)
                Else
                    dRadSegStartAngle = oRSeg0.StartAngle
                End If

                If i = 2 Then
                    dRadSeg1StartAngle = oRSeg1.StartAngle + (PI * 2)
                Else
                    dRadSeg1StartAngle = oRSeg1.StartAngle
                End If
                If (((dRadSegStartAngle + oRSeg0.EndAngle) + 0.03125) > dRadSeg1StartAngle) And _
                    ((dRadSegStartAngle + oRSeg0.EndAngle) - 0.03125) < dRadSeg1StartAngle Then
                    oPoint.X = oRSeg0.CenterX + (oRSeg0.Radius * Cos(oRSeg0.StartAngle + oRSeg0.EndAngle))
                    oPoint.Y = oRSeg0.CenterY + (oRSeg0.Radius * Sin(oRSeg0.StartAngle + oRSeg0.EndAngle))
                ElseIf (((dRadSeg1StartAngle + oRSeg1.EndAngle) + 0.03125) > dRadSegStartAngle) And _
                        ((dRadSeg1StartAngle + oRSeg1.EndAngle) - 0.03125) < dRadSegStartAngle Then
                    oPoint.X = oRSeg0.CenterX + (oRSeg0.Radius * Cos(oRSeg0.StartAngle))
                    oPoint.Y = oRSeg0.CenterY + (oRSeg0.Radius * Sin(oRSeg0.StartAngle))
                Else
                    dDistanceFromRadCenters = Sqrt(((oRSeg0.CenterX - oRSeg1.CenterX) ^ 2) + _
                                              (oRSeg0.CenterY - oRSeg1.CenterY) ^ 2)
                    ' Circles that are apart by no more than 1/32 beyond touching get the point on
                    ' arc 0 toward arc 1's centre. Circles farther apart leave oPoint at its new
                    ' value.
                    If dDistanceFromRadCenters > oRSeg0.Radius + oRSeg1.Radius Then
                        If dDistanceFromRadCenters <= ((oRSeg0.Radius + oRSeg1.Radius) + 0.03125F) Then
                            dAngleOfLineBetweenCenters = GetAngle(oRSeg0.CenterX, oRSeg0.CenterY, oRSeg1.CenterX, oRSeg1.CenterY)
                            oPoint.X = oRSeg0.CenterX + (oRSeg0.Radius * Cos(dAngleOfLineBetweenCenters))
                            oPoint.Y = oRSeg0.CenterY + (oRSeg0.Radius * Sin(dAngleOfLineBetweenCenters))
                        End If
                    ElseIf dDistanceFromRadCenters < Abs(oRSeg0.Radius - oRSeg1.Radius) Then

                    Else
                        Dim a0 As Double
                        Dim h0 As Double

                        Dim d As Double = dDistanceFromRadCenters
                        Dim r0 As Double = oRSeg0.Radius
                        Dim r1 As Double = oRSeg1.Radius

                        ' a0 is the distance from arc 0's centre to the chord between the two
                        ' intersections, measured along the line between centres. With d = 10 and
                        ' r0 = r1 = 6, a0 = 100 / 20 = 5.
                        a0 = (((r0 ^ 2) - (r1 ^ 2)) + (d ^ 2)) / (2 * d)

                        Dim x2, y2 As Double
                        Dim p2 As New WeltaRia.Point

                        x2 = oRSeg0.CenterX + (a0 * (oRSeg1.CenterX - oRSeg0.CenterX) / d)
                        y2 = oRSeg0.CenterY + (a0 * (oRSeg1.CenterY - oRSeg0.CenterY) / d)
                        p2.X = x2
                        p2.Y = y2

                        ' h0 is the half-chord length: √(36 - 25) ≈ 3.317 in the example.
                        h0 = Math.Sqrt((r0 ^ 2) - (a0 ^ 2))

                        Dim x3, y3 As Double
                        ' The two intersections lie h0 on either side of the chord midpoint,
                        ' perpendicular to the line between centres.
                        x3 = p2.X + (h0 * (oRSeg1.CenterY - oRSeg0.CenterY) / d)
                        y3 = p2.Y - (h0 * (oRSeg1.CenterX - oRSeg0.CenterX) / d)

                        Dim x4, y4 As Double
                        x4 = p2.X - (h0 * (oRSeg1.CenterY - oRSeg0.CenterY) / d)
                        y4 = p2.Y + (h0 * (oRSeg1.CenterX - oRSeg0.CenterX) / d)

                        Dim P0 As New WeltaRia.Point
                        Dim P1 As New WeltaRia.Point
                        P0.X = x3
                        P0.Y = y3

                        P1.X = x4
                        P1.Y = y4

                        oPoint = P0
                        oPoint2 = P1
                    End If
                End If
                ' The loop stops at the first point with both coordinates positive. Otherwise the
                ' next offset is tried and may overwrite the point.
                If oPoint.X > 0 And oPoint.Y > 0 Then Exit For
            Next
        End If
    End Sub

    ''' <summary>
    ''' True when the point is within 0.001 of the radius and its angle lies inside the arc's sweep,
    ''' with 0.001 of angular slack.
    ''' </summary>
    Private Function IsPointOnArc(ByVal RadSeg As WeltaRia.RadiusSegment, ByVal oPoint As WeltaRia.Point) As Boolean
        Dim bResults As Boolean = False
        Dim TOLERANCE As Double = 0.001
        Dim dRadOfPoint As Double
        dRadOfPoint = Sqrt((RadSeg.CenterX - oPoint.X) ^ 2 + (RadSeg.CenterY - oPoint.Y) ^ 2)
        If Abs(dRadOfPoint - RadSeg.Radius) <= TOLERANCE Then
            Dim dAngleOfPoint As Double
            dAngleOfPoint = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)

            Dim dAngleOfRadSegStart As Double
            Dim dAngleOfRadSegEnd As Double
            dAngleOfRadSegStart = RadSeg.StartAngle
            dAngleOfRadSegEnd = RadSeg.EndAngle
            ' A negative sweep is turned into the same arc with a positive sweep, as in
            ' GetParallelLines.
            If dAngleOfRadSegEnd < 0 Then
                dAngleOfRadSegStart = dAngleOfRadSegStart + dAngleOfRadSegEnd
                dAngleOfRadSegEnd = Abs(dAngleOfRadSegEnd)
            End If
            If dAngleOfRadSegStart < 0 Then dAngleOfRadSegStart += 2 * PI
            If dAngleOfPoint >= dAngleOfRadSegStart - TOLERANCE Then
                If dAngleOfPoint <= dAngleOfRadSegStart + dAngleOfRadSegEnd + TOLERANCE Then
                    bResults = True
                End If
            Else
                ' A point angle below the start is tried again one turn higher, so arcs crossing
                ' angle 0 match. With start 5.5 and sweep 1.2, a point at 0.2 becomes 6.48, which
                ' is inside 5.5 to 6.7.
                dAngleOfPoint = dAngleOfPoint + (2 * PI)
                If dAngleOfPoint >= dAngleOfRadSegStart - TOLERANCE Then
                    If dAngleOfPoint <= dAngleOfRadSegStart + dAngleOfRadSegEnd + TOLERANCE Then
                        bResults = True
                    End If
                End If
            End If
        End If
        Return bResults
    End Function
#Region " Grille Dimension Drawing "

    ''' <summary>
    ''' Any exception from CalcGrilleBom is caught and discarded, so the caller never sees a
    ''' failure.
    ''' </summary>
    Public Sub DrawGrilleDimensions(ByVal oWindow As WeltaRia.Window)

        ' This runs before the pattern check, so glass shapes are filled in even when the window
        ' has no grille pattern.
        For Each oGl As Glass In oWindow.glass
            If oGl.GlassShape = WindowTypes.Undefined Then oGl.GlassShape = oWindow.WindowType
        Next

        Try
            If Not oWindow.Grillepattern Is Nothing Then
                CalcGrilleBom(oWindow, GrilleBOMTypes.RunGrilleDimensionDrawing)
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
