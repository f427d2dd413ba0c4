' Builds the layered outline of a four-lobed shape inside a square of side Frame Width at
' StartX/StartY, taking its sizes from named entries in m_AL. DrawMeLayers runs one pass per
' layer: outside frame, any numbered additional details, glass, then daylight opening. Each pass
' moves the outline inward by that layer's head offset. It builds one lobe as a segment list,
' rotates it onto all four sides into a DrawRegion, and appends that region, wrapped in a
' LayerContainer, to the caller's list. The glass and daylight opening passes also write a
' rectangle and segments into the first Glass of Me.glass, which is created when that list is
' empty.
Imports System.Math
Imports DorroTo.RenderControl.Primes

Public Class Quattrefoil
    Inherits Parametric

    ''' <summary>
    ''' Appends one LayerContainer per layer to oALLayers and returns a new error list that nothing
    ''' here adds to.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALErrors As New ArrayList

        ' NoGlass is True when there is no glass list or it is empty; in that case a fresh Glass
        ' is built and added only after the daylight opening pass.
        Dim NoGlass As Boolean
        If IsNothing(Me.glass) Then
            Me.glass = New GlassList
            NoGlass = True
        Else
            If Me.glass.Count > 0 Then
                NoGlass = False
            Else
                NoGlass = True
            End If
        End If

        ' StartX and StartY are read without a presence check, while the optional sizes below stay
        ' 0 when their entry is missing.
        Dim StartX As Single = m_AL("StartX").f
        Dim StartY As Single = m_AL("StartY").f

        Dim FrameWidth As Single
        If Not m_AL("Frame Width") Is Nothing Then FrameWidth = m_AL("Frame Width").f
        Dim RecWidth As Single
        If Not m_AL("Rectangle Width") Is Nothing Then RecWidth = m_AL("Rectangle Width").f

        Dim FrameRadius As Single
        If Not m_AL("Frame Radius") Is Nothing Then FrameRadius = m_AL("Frame Radius").f

        Dim FrameInsideRadius As Single
        If Not m_AL("Frame Inside Radius") Is Nothing Then FrameInsideRadius = m_AL("Frame Inside Radius").f

        Dim MinGlassRadius As Single
        If Not m_AL("Minimum Glass Radius") Is Nothing Then MinGlassRadius = m_AL("Minimum Glass Radius").f

        Dim GlassOutsideRadius As Single
        If Not IsNothing(m_AL("Glass Outside Radius")) Then GlassOutsideRadius = m_AL("Glass Outside Radius").f

        Dim GlassHeadOffset As Single
        If Not m_AL("Glass Head Offset") Is Nothing Then GlassHeadOffset = m_AL("Glass Head Offset").f

        Dim GlassOffset As Single
        ' Without its own entry, the glass pass uses Glass Head Offset for the rectangle-side
        ' offset as well.
        If m_AL("Rectangle Glass Offset") Is Nothing Then
            GlassOffset = GlassHeadOffset
        Else
            GlassOffset = m_AL("Rectangle Glass Offset").f
        End If

        Dim DaylightOpeningHeadOffset As Single
        If Not m_AL("Daylight Opening Head Offset from Glass") Is Nothing Then DaylightOpeningHeadOffset = m_AL("Daylight Opening Head Offset from Glass").f

        Dim bFirstLayer As Boolean = True
        Dim bContinue As Boolean = True
        Dim bDoGlass As Boolean = False
        Dim bDoDO As Boolean = False

        Dim oGlassSeg As Glass
        ' An existing first Glass is reused, and the three calls below empty it so that a redraw
        ' does not stack segments onto the old ones.
        If NoGlass Then
            oGlassSeg = New Glass
        Else
            oGlassSeg = Me.glass(0)
        End If
        oGlassSeg.oPC.ClearPrimes()
        oGlassSeg.GlassSegments.Clear()
        oGlassSeg.DOSegments.Clear()

        Dim i As Integer = 0
        ' Branch order per pass: outside frame, then "Additional Detail n" for n = 1, 2, … while
        ' that key exists, then the first number with no key takes the glass pass, and the next
        ' pass with no key becomes the daylight opening pass, which ends the loop.
        While bContinue
            Dim HeadOffset As Single
            Dim GlassHeadOffsetFromThis As Single
            Dim LayerType As String
            If i = 0 Then
                If Not IsNothing(m_AL("OS Frame Head Offset")) And bFirstLayer Then
                    HeadOffset = m_AL("OS Frame Head Offset").f
                    GlassHeadOffsetFromThis = HeadOffset
                    bFirstLayer = False
                    ' The decrement makes the increment at the end of the pass land back on 0, so
                    ' the next pass redraws at offset 0. Because i is -1 at the labelling step,
                    ' this offset layer falls to "Additional Detail".
                    i -= 1
                Else
                    HeadOffset = 0.0
                    GlassHeadOffsetFromThis = HeadOffset
                End If
            ElseIf Not IsNothing(m_AL("Additional Detail " & i & " Head Offset")) Then
                HeadOffset = m_AL("Additional Detail " & i & " Head Offset").f
                GlassHeadOffsetFromThis = HeadOffset
                LayerType = "Inside Frame"
            ElseIf Not bDoGlass Then
                HeadOffset = GlassHeadOffset
                GlassHeadOffsetFromThis = GlassOffset
                bDoGlass = True
            Else
                HeadOffset = GlassHeadOffset + DaylightOpeningHeadOffset
                GlassHeadOffsetFromThis = HeadOffset
                bDoDO = True
            End If

            'DRAW PRIMES
            Dim oPrimeFill As PrimeFill
            ' The daylight opening outline is drawn with no fill, while every other layer lets the
            ' region detect its fill.
            If bDoDO Then
                oPrimeFill = PrimeFill.None
            Else
                oPrimeFill = PrimeFill.AutoDetect
            End If
            Dim oDR As New DrawRegion(oPrimeFill)

            Dim oGlassDR As New DrawRegion(oPrimeFill)

            ' The small connecting arcs grow with the head offset. Only on the glass pass are they
            ' held to at least Minimum Glass Radius.
            Dim CurGlassRadius As Single = FrameInsideRadius + HeadOffset
            If Not bDoDO And bDoGlass Then
                If CurGlassRadius <= MinGlassRadius Then CurGlassRadius = MinGlassRadius
            End If

            ' Left edge of the central rectangle, moved inward by this layer's offset. The same
            ' value serves as the top edge, since the shape is square.
            Dim XCenterPivot As Double = StartX + FrameWidth / 2 - RecWidth / 2 + GlassHeadOffsetFromThis
            Dim YCenterPivot As Double = StartY + FrameWidth / 2 - RecWidth / 2 + GlassHeadOffsetFromThis

            ' Centre of the left lobe's head circle, placed so that its leftmost point lies at
            ' StartX + HeadOffset for radius FrameRadius - HeadOffset.
            Dim CenterX As Single = StartX + FrameRadius
            Dim CenterY As Single = StartY + FrameWidth / 2

            Dim CenterAdjustment As Single = 0.0
            If bDoDO Then
            ElseIf bDoGlass AndAlso GlassOutsideRadius > 0 Then

                ' Shifts the head centre so that a Glass Outside Radius keeps the leftmost point
                ' fixed. With FrameRadius 10, HeadOffset 2 and Glass Outside Radius 6, the
                ' adjustment is 2 and the centre sits at StartX + 8, so the edge stays at StartX +
                ' 2.
                CenterAdjustment = FrameRadius - HeadOffset - GlassOutsideRadius
                CenterX -= CenterAdjustment

            End If

            ' One arc radius left of the rectangle edge, so the connecting arc is tangent to the
            ' vertical line there.
            Dim CurFrameRadiusCenterX As Double = StartX + FrameWidth / 2 - RecWidth / 2 - (CurGlassRadius - GlassHeadOffsetFromThis)
            ' Takes the centre above the lobe centre at distance Rad + CurGlassRadius from it,
            ' which makes the connecting arc externally tangent to the head arc. This is
            ' Pythagoras with the known horizontal gap.
            Dim CurFrameRadiusCenterY As Double = CenterY - Sqrt((FrameRadius + (CurGlassRadius - HeadOffset) - CenterAdjustment) ^ 2 - ((CenterX - CurFrameRadiusCenterX) ^ 2))

            ' Angle of the line between the two centres; the tangent point lies on it, so it
            ' bounds both arcs.
            Dim theta As Double = Math.Atan((CenterY - CurFrameRadiusCenterY) / (CenterX - CurFrameRadiusCenterX))
            ' The vertical line runs from the rectangle's top edge down to the connecting arc's
            ' centre height, where the arc meets it.
            Dim CurFrameVertLength As Double = CurFrameRadiusCenterY - (StartY + (FrameWidth - RecWidth) / 2 + GlassHeadOffsetFromThis)

            ' Both rectangles are squares inset by HeadOffset on every side.
            If bDoDO Then
                oGlassSeg.DOStartX = CSng(StartX + HeadOffset)
                oGlassSeg.DOStartY = CSng(StartY + HeadOffset)
                oGlassSeg.DOWidth = CSng(FrameWidth - 2 * HeadOffset)
                oGlassSeg.DOHeight = CSng(FrameWidth - 2 * HeadOffset)
            ElseIf bDoGlass Then
                oGlassSeg.StartX = CSng(StartX + HeadOffset)
                oGlassSeg.StartY = CSng(StartY + HeadOffset)
                oGlassSeg.Width = CSng(FrameWidth - 2 * HeadOffset)
                oGlassSeg.Height = CSng(FrameWidth - 2 * HeadOffset)
            End If


            Dim spts As New SegmentList 'List that holds the Segments For GDL3 Prime
            ' One lobe is described as: top line, upper connecting arc, head arc, lower connecting
            ' arc, bottom line. The lower parts mirror the upper parts across the midline StartY +
            ' FrameWidth / 2.
            spts.AddLineSegment(CSng(XCenterPivot), CSng(YCenterPivot), CSng(XCenterPivot), CSng(YCenterPivot + CurFrameVertLength))
            spts.AddRadiusSegment(CurGlassRadius, CSng(CurFrameRadiusCenterX), _
                                  CSng(CurFrameRadiusCenterY), _
                                  CSng(theta), CSng(-theta))

            ' Rad must equal the value used in the distance at CurFrameRadiusCenterY, or the arcs
            ' would no longer touch.
            Dim Rad As Single = FrameRadius - HeadOffset

            If bDoDO Then
            ElseIf bDoGlass AndAlso GlassOutsideRadius > 0 Then
                Rad = GlassOutsideRadius
            End If

            ' The head arc starts at PI - theta and its second angle is 2 * theta, centred on the
            ' leftward direction between the two tangent points.
            spts.AddRadiusSegment(Rad, CSng(CenterX), CSng(CenterY), CSng(PI - theta), CSng(theta * 2)) 'radial head
            spts.AddRadiusSegment(CurGlassRadius, CSng(CurFrameRadiusCenterX), _
                                  CSng((StartY + FrameWidth) - (CurFrameRadiusCenterY - StartY)), _
                                  0, CSng(-theta))

            spts.AddLineSegment(CSng(XCenterPivot), CSng(StartY + FrameWidth - (FrameWidth - RecWidth) / 2 - GlassHeadOffsetFromThis - CurFrameVertLength), _
                              CSng(XCenterPivot), CSng(StartY + FrameWidth - (FrameWidth - RecWidth) / 2 - GlassHeadOffsetFromThis))


            ' Four passes place the same lobe on each side. Each point is rotated about
            ' StartX/StartY and then moved to a corner of the square, so for example an offset of
            ' (3, 5) in pass 1 lands at (StartX + 5, StartY + FrameWidth - 3).
            Dim r As Integer = 0
            Do
                Dim mat_angle As Single
                Dim pt As Point

                Select Case r
                    Case 0 'First Pass.  This pass will draw for segment list as is
                        mat_angle = 0.0
                        pt = New Point(StartX, StartY)
                    Case 1 'Second pass.  This pass will draw for segment list rotated by 90 degrees (Pi/2)
                        mat_angle = -PI / 2
                        pt = New Point(StartX, StartY + FrameWidth)
                    Case 2 'Third Pass.  This pass will draw for segment list rotated by 180 degrees (Pi)
                        mat_angle = -PI
                        pt = New Point(StartX + FrameWidth, StartY + FrameWidth)
                    Case 3 'Fourth Pass.  This pass will draw for segment list rotated by 270 degrees (3Pi/2)
                        mat_angle = -PI * (3 / 2)
                        pt = New Point(StartX + FrameWidth, StartY)
                End Select

                Dim iRadCount As Integer = 0
                For Each oSeg As ISegment In spts
                    If oSeg.SegmentType = SegmentTypes.Line Then
                        ' Each point is taken relative to StartX/StartY, turned by mat_angle and
                        ' then moved by the pass corner pt.
                        Dim oLineSeg As LineSegment = oSeg


                        'ROTATION*******************
                        Dim LineCenter As Double = Sqrt((oLineSeg.StartX - StartX) ^ 2 + (oLineSeg.StartY - StartY) ^ 2)
                        Dim LineTheta As Double = Atan((oLineSeg.StartY - StartY) / (oLineSeg.StartX - StartX))

                        Dim LineStartX As Double = LineCenter * Cos(LineTheta + mat_angle)
                        Dim LineStartY As Double = LineCenter * Sin(LineTheta + mat_angle)

                        LineCenter = Sqrt((oLineSeg.EndX - StartX) ^ 2 + (oLineSeg.EndY - StartY) ^ 2)
                        LineTheta = Atan((oLineSeg.EndY - StartY) / (oLineSeg.EndX - StartX))

                        Dim LineEndX As Double = LineCenter * Cos(LineTheta + mat_angle)
                        Dim LineEndY As Double = LineCenter * Sin(LineTheta + mat_angle)


                        oDR.AddLine(CSng(LineStartX + pt.X), CSng(LineStartY + pt.Y), CSng(LineEndX + pt.X), CSng(LineEndY + pt.Y))
                        If bDoDO Then
                            oGlassSeg.DOSegments.AddLineSegment(CSng(LineStartX + pt.X), CSng(LineStartY + pt.Y), CSng(LineEndX + pt.X), CSng(LineEndY + pt.Y))
                        ElseIf bDoGlass Then
                            oGlassSeg.GlassSegments.AddLineSegment(CSng(LineStartX + pt.X), CSng(LineStartY + pt.Y), CSng(LineEndX + pt.X), CSng(LineEndY + pt.Y))
                        End If

                    Else
                        iRadCount += 1


                        'ROTATION*******************
                        Dim oRadSeg As RadiusSegment = oSeg

                        ' Only the arc centre is moved. The radius does not change under rotation,
                        ' and Atan2 keeps the centre's quadrant.
                        Dim RadCenter As Double = Sqrt((oRadSeg.CenterX - StartX) ^ 2 + (oRadSeg.CenterY - StartY) ^ 2)
                        Dim RadTheta As Double = Atan2(oRadSeg.CenterY - StartY, oRadSeg.CenterX - StartX)

                        Dim MaterialCenterX As Double = RadCenter * Cos(RadTheta + mat_angle)
                        Dim MaterialCenterY As Double = RadCenter * Sin(RadTheta + mat_angle)

                        ' Only the start angle gets mat_angle; the second angle is passed through
                        ' unchanged to both the region and the glass segment lists.
                        oDR.AddArc(CSng(MaterialCenterX + pt.X), CSng(MaterialCenterY + pt.Y), oRadSeg.Radius, oRadSeg.StartAngle + mat_angle, oRadSeg.EndAngle)
                        If bDoDO Then
                            oGlassSeg.DOSegments.AddRadiusSegment(oRadSeg.Radius, MaterialCenterX + pt.X, MaterialCenterY + pt.Y, oRadSeg.StartAngle + mat_angle, oRadSeg.EndAngle)
                        ElseIf bDoGlass Then
                            oGlassSeg.GlassSegments.AddRadiusSegment(oRadSeg.Radius, MaterialCenterX + pt.X, MaterialCenterY + pt.Y, oRadSeg.StartAngle + mat_angle, oRadSeg.EndAngle)
                        End If
                    End If

                Next

                r += 1
            Loop Until r > 3


            ' The label is chosen after drawing, from i and the flags, so it overrides the value
            ' set in the branch above.
            If i = 0 Then
                LayerType = "Outside Frame"
            ElseIf bDoGlass Then
                If bDoDO Then
                    LayerType = "Daylight Opening"
                Else
                    LayerType = "Glass"
                End If
            Else
                LayerType = "Additional Detail"
            End If

            ' Runs on the last pass, so the new Glass already holds both its glass and its
            ' daylight opening data when it is added.
            If bDoDO And NoGlass Then Me.glass.Add(oGlassSeg)

            Dim oLC As New LayerContainer(LayerType)
            oLC.AddPrime(oDR)
            ' oALLayers is the caller's list, so the layers come out in pass order, outermost
            ' first.
            oALLayers.Add(oLC)
            i += 1

            ' The daylight opening pass is always the last one.
            If bDoDO Then bContinue = False
        End While

        Return oALErrors
    End Function


End Class
