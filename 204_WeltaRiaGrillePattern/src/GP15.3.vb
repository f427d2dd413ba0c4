' Builds closed grille-bar outlines for elliptical and oval openings as lists of arc and line
' segments. It also reorders the window's glass list, derives a cut-length glass from a surround
' outline, and finds a point on the small open hub. DrawQuarterEllipticalBar fits a quarter
' ellipse with a small and a large radius, then calls DrawEllipticalBarSegments once per glass
' layer, storing each result in a different segment list of one GrilleBar. DrawOval either mirrors
' the quarter of arcs stored in StaticBar into four quadrants, or computes eight arcs positioned
' with GetLine and GetConnectionPoint. A RadiusSegment's EndAngle is used as a signed sweep added
' to StartAngle, as the end-point formulas here show.
Imports WeltaRia.Interface.Enumerations
Imports WeltaRia.Interface
Imports System.Math
Imports WeltaRia.CommonLibrary

Partial Public Class GP15 : Inherits clsGrillePattern
#Region " Draw Ellipctical Bar "
  ''' <summary>
  ''' Outlines a bar of width BarThickness that follows a major arc (MjrCenter, MjrRadius) joined at
  ''' angle MnrAngle by minor arcs at MnrCenterLeft and/or MnrCenterRight. A minor centre given as
  ''' the empty point (0,0) marks that side as absent, and the bar is cut there by a vertical line
  ''' at StartEndX. A present side is cut by a horizontal line at BarStartY. Segments are added as:
  ''' left outer minor arc, outer major arc, right end, inner major arc, then left inner minor arc
  ''' and left end.
  ''' </summary>
  Private Function DrawEllipticalBarSegments(ByVal BarStartY As Single, ByVal MjrCenter As System.Drawing.PointF, _
                                             ByVal MjrRadius As Single, ByVal MnrCenterLeft As System.Drawing.PointF, _
                                             ByVal MnrCenterRight As System.Drawing.PointF, ByVal MnrRadius As Single, _
                                             ByVal MnrAngle As Single, ByVal BarThickness As Single, _
                                             Optional ByVal StartEndX As Single = 0) As SegmentList
    Dim IRadiusSeg As RadiusSegment
    Dim IStartRadiusSeg As RadiusSegment
    Dim EndLineSeg As LineSegment, EndRadiusSeg As RadiusSegment
    Dim lMnrOffset1 As Single, lMnrOffset2 As Single
    Dim lMjrBarStartY As Single    'Circular bar start y value.
    Dim lMjrAngleOuter As Double, _
        lMjrAngleInner As Double
    Dim lMnrAngle1 As Single
    Dim lMnrAngle2 As Single
    Dim Segs As SegmentList, JoineryItem As String
    Dim lRadiusAngleInner As Single, lRadiusAngleOuter As Single
    Dim lOffsetY As Single, lSideSweepAngle As Single

    ' Vertical distance from BarStartY to the minor centre that is present; the right centre is
    ' used only when the left one is the empty point, so with both given the left one sets it.
    If MnrCenterLeft.Y = 0 And MnrCenterLeft.X = 0 Then
      lOffsetY = BarStartY - MnrCenterRight.Y
    Else
      lOffsetY = BarStartY - MnrCenterLeft.Y
    End If
    ' Angle from the minor centre at which the line y = BarStartY meets the outer and inner edge,
    ' since sin(angle) = offset / edge radius. Example: MnrRadius 10, BarThickness 2, offset 3
    ' give asin(3/11) ≈ 0.276 rad and asin(3/9) ≈ 0.340 rad; an offset of 0 gives 0 for both. Asin
    ' returns NaN if the offset exceeds the inner edge radius, so BarStartY must stay within it.
    lRadiusAngleOuter = Asin(lOffsetY / (MnrRadius + BarThickness / 2))
    lRadiusAngleInner = Asin(lOffsetY / (MnrRadius - BarThickness / 2))

    lMnrOffset1 = MnrRadius - Math.Cos(lRadiusAngleOuter) * MnrRadius
    lMnrOffset2 = MnrRadius - Math.Cos(lRadiusAngleInner) * MnrRadius

    Segs = New SegmentList()

    '-------- Draw Left Radius Segment
    If MnrCenterLeft.X > 0 Then
      ' Outer edge of the left minor arc: it starts at the junction PI - MnrAngle, and its sweep
      ' MnrAngle - lRadiusAngleOuter ends it at PI - lRadiusAngleOuter, which lies on y =
      ' BarStartY. This side is drawn only when MnrCenterLeft.X > 0, not merely when the point is
      ' non-empty.
      IStartRadiusSeg = New RadiusSegment
      With IStartRadiusSeg
        .CenterX = MnrCenterLeft.X
        .CenterY = MnrCenterLeft.Y
        .Radius = MnrRadius + BarThickness / 2
        .SegmentType = SegmentTypes.cArc
        .StartAngle = PI - MnrAngle
        .EndAngle = MnrAngle - lRadiusAngleOuter
      End With
      '------ Copy settings since Left radius segment will be inserted before right radius segment for clockwise ordering.
      EndRadiusSeg = IStartRadiusSeg.CloneMe

      Segs.Add(IStartRadiusSeg)
    End If

    '-------- Draw Right Segment
    lMjrAngleOuter = 0
    lMjrAngleInner = 0
    ' Cut angles are needed only when one side is absent: each is the angle on the major circle
    ' whose point has x = StartEndX, because cos(angle) = (StartEndX - MjrCenter.X) / edge radius.
    ' Example: centre x 50, StartEndX 40, MjrRadius 20, BarThickness 2 give PI/2 + asin(10/21) ≈
    ' 2.067 rad outer, and 50 + 21·cos(2.067) ≈ 40. With both sides present they stay 0 and are
    ' not read.
    If MnrCenterRight.X = 0 And MnrCenterRight.Y = 0 Then
      lMjrAngleOuter = PI / 2 + Asin((MjrCenter.X - StartEndX) / (MjrRadius + BarThickness / 2))
      lMjrAngleInner = PI / 2 + Asin((MjrCenter.X - StartEndX) / (MjrRadius - BarThickness / 2))
    ElseIf MnrCenterLeft.X = 0 And MnrCenterLeft.Y = 0 Then
      lMjrAngleOuter = PI / 2 - Asin((StartEndX - MjrCenter.X) / (MjrRadius + BarThickness / 2))
      lMjrAngleInner = PI / 2 - Asin((StartEndX - MjrCenter.X) / (MjrRadius - BarThickness / 2))
    End If

    '---- Draw Right Radius segment.
    IRadiusSeg = New RadiusSegment
    ' Outer edge of the major arc. With the right side absent it runs from the StartEndX cut angle
    ' to the left junction PI - MnrAngle. With the left side absent it runs from the right
    ' junction MnrAngle to the cut angle. With both present it spans MnrAngle to PI - MnrAngle.
    With IRadiusSeg
      .CenterX = MjrCenter.X
      .CenterY = MjrCenter.Y
      .Radius = MjrRadius + BarThickness / 2
      .SegmentType = SegmentTypes.cArc
      If MnrCenterRight.X = 0 And MnrCenterRight.Y = 0 Then
        .StartAngle = lMjrAngleOuter
        .EndAngle = PI - lMjrAngleOuter - MnrAngle
      ElseIf MnrCenterLeft.X = 0 And MnrCenterLeft.Y = 0 Then
        .StartAngle = MnrAngle
        .EndAngle = lMjrAngleOuter - MnrAngle
      Else
        .StartAngle = MnrAngle
        .EndAngle = PI - MnrAngle * 2
      End If
    End With

    Segs.Add(IRadiusSeg)
    '------- Draw Right Line Segment Between Two Radius Segments.
    Dim lCircleBarStartX As Single

    ' Right side absent: a vertical line at x = StartEndX joins outer edge to inner edge; Cos(PI/2
    ' - a) equals Sin(a), so each y is the centre's y plus the edge radius times the sine of that
    ' edge's cut angle.
    If MnrCenterRight.X = 0 And MnrCenterRight.Y = 0 Then
      EndLineSeg = New LineSegment(StartEndX, MjrCenter.Y + (MjrRadius + BarThickness / 2) * Math.Cos(PI / 2 - lMjrAngleOuter), StartEndX, MjrCenter.Y + (MjrRadius - BarThickness / 2) * Math.Cos(PI / 2 - lMjrAngleInner))
      Segs.Add(EndLineSeg)

    Else
      '------- Draws Outer Right Radius Segment
      IRadiusSeg = New RadiusSegment
      ' Outer edge of the right minor arc, from its point on y = BarStartY (angle
      ' lRadiusAngleOuter) to the junction angle MnrAngle.
      With IRadiusSeg
        .CenterX = MnrCenterRight.X
        .CenterY = MnrCenterRight.Y
        .Radius = MnrRadius + BarThickness / 2
        .SegmentType = SegmentTypes.cArc
        .StartAngle = 0 + lRadiusAngleOuter
        .EndAngle = MnrAngle - lRadiusAngleOuter
      End With

      Segs.Add(IRadiusSeg)

      '---- Draws Line Segment Between Outer and Inner Radius Segments using the Circular Bar Start X values
      '---- determined by the inner and outer radius segments.
      EndLineSeg = New LineSegment
      ' The end line lies on y = BarStartY; EndX is the outer arc's start point, CenterX +
      ' Radius·cos(StartAngle).
      With EndLineSeg
        .StartX = MnrCenterRight.X + MnrRadius - BarThickness / 2 - lMnrOffset2
        .StartY = BarStartY
        .EndX = IRadiusSeg.Radius * Cos(IRadiusSeg.StartAngle) + IRadiusSeg.CenterX
        .EndY = BarStartY
      End With

      '---- Draw Inner Radius Segment.

      IRadiusSeg = New RadiusSegment
      ' Inner edge of the right minor arc, drawn with a negative sweep from MnrAngle back to
      ' lRadiusAngleInner.
      With IRadiusSeg
        .CenterX = MnrCenterRight.X
        .CenterY = MnrCenterRight.Y
        .Radius = MnrRadius - BarThickness / 2
        .SegmentType = SegmentTypes.cArc
        .StartAngle = MnrAngle
        .EndAngle = -MnrAngle + lRadiusAngleInner
      End With

      '------ Dynamically assigning offset to cicular bar and sides offset made by cicular bar.
      With EndLineSeg
        ' StartX is taken from the inner arc's end point at angle StartAngle + EndAngle =
        ' lRadiusAngleInner, which lies on y = BarStartY, so the line meets both arc ends exactly.
        .StartX = IRadiusSeg.Radius * Cos(IRadiusSeg.StartAngle + IRadiusSeg.EndAngle) + IRadiusSeg.CenterX
      End With

      Segs.Add(EndLineSeg)
      Segs.Add(IRadiusSeg)
    End If

    '---- Draw Left Radius Segment.
    IRadiusSeg = New RadiusSegment
    ' Inner edge of the major arc: in each of the three cases it covers the same two angles as the
    ' outer edge but runs between them in the opposite direction.
    With IRadiusSeg
      .CenterX = MjrCenter.X
      .CenterY = MjrCenter.Y
      .Radius = MjrRadius - BarThickness / 2
      .SegmentType = SegmentTypes.cArc
      If MnrCenterRight.X = 0 And MnrCenterRight.Y = 0 Then
        .StartAngle = PI - MnrAngle
        .EndAngle = MnrAngle - (PI - lMjrAngleInner)
      ElseIf MnrCenterLeft.X = 0 And MnrCenterLeft.Y = 0 Then
        .StartAngle = lMjrAngleInner
        .EndAngle = -(lMjrAngleInner - MnrAngle)
      Else
        .StartAngle = PI - MnrAngle
        .EndAngle = -(PI - MnrAngle * 2)
      End If
    End With

    Segs.Add(IRadiusSeg)

    ' Left side present: its inner minor arc runs from PI - lRadiusAngleInner, on y = BarStartY,
    ' to the junction PI - MnrAngle, and a horizontal line on BarStartY then joins the inner and
    ' outer left arcs.
    If MnrCenterLeft.X > 0 Then
      '---- Draw Left Inner Depth Radius.
      IRadiusSeg = New RadiusSegment
      With IRadiusSeg
        .CenterX = MnrCenterLeft.X
        .CenterY = MnrCenterLeft.Y
        .Radius = MnrRadius - BarThickness / 2
        .SegmentType = SegmentTypes.cArc
        .StartAngle = PI - lRadiusAngleInner
        .EndAngle = -MnrAngle + lRadiusAngleInner
      End With
      Segs.Add(IRadiusSeg)

      '------- Draw Left Line Segment Between Two Radius Segments.
      EndLineSeg = New LineSegment
      With EndLineSeg
        .StartX = MnrCenterLeft.X - MnrRadius + BarThickness / 2 + lMnrOffset2
        .StartY = BarStartY
        .EndX = MnrCenterLeft.X - MnrRadius - BarThickness / 2 + lMnrOffset1
        .EndY = BarStartY
        If Not IsNothing(EndRadiusSeg) Then    'If New GrillePattern routine is already used, EndRadiusSeg is not nothing.
          ' StartX is the inner left arc's start point. EndX is the outer left arc's end point,
          ' written as CenterX - Radius·Cos(PI - end), which equals CenterX + Radius·Cos(end) with
          ' end = StartAngle + EndAngle = PI - lRadiusAngleOuter.
          .StartX = IRadiusSeg.Radius * Cos(IRadiusSeg.StartAngle) + IRadiusSeg.CenterX
          .EndX = EndRadiusSeg.CenterX - EndRadiusSeg.Radius * Cos(PI - (EndRadiusSeg.EndAngle + EndRadiusSeg.StartAngle))
        End If
      End With
      Segs.Add(EndLineSeg)
    Else
      ' Left side absent: a vertical line at x = StartEndX from the inner edge to the outer edge,
      ' using the sines of the two cut angles.
      EndLineSeg = New LineSegment
      With EndLineSeg
        .StartX = StartEndX
        .EndX = StartEndX
        .StartY = MjrCenter.Y + (MjrRadius - BarThickness / 2) * Math.Sin(lMjrAngleInner)
        .EndY = MjrCenter.Y + (MjrRadius + BarThickness / 2) * Math.Sin(lMjrAngleOuter)
      End With

      Segs.Add(EndLineSeg)
    End If

    Return Segs
  End Function

  ''' <summary>
  ''' Builds a circular-type GrilleBar for a quarter-ellipse box BarWidth by BarHeight starting at
  ''' (BarStartX, BarStartY), replacing the ellipse with a small circle of radius lMjrRadius meeting
  ''' a large circle of radius lMnrRadius at angle lMnrAngle. Facing picks which side the curve
  ''' bends toward, and each glass layer gets its own outline.
  ''' </summary>
  Private Function DrawQuarterEllipticalBar(ByVal oGlass As Glass, ByVal BarStartX As Single, ByVal BarStartY As Single, _
                                            ByVal BarWidth As Single, ByVal BarHeight As Single, ByVal BarThickness As Single, _
                                            ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, _
                                            ByRef JoineryType As JoineryInfo) As GrilleBar

    '----- Routine to draw a joinery for only quarter eliptical window.
    Dim lMjrRadius As Double
    Dim lMnrRadius As Double
    Dim lMnrAngle As Double
    Dim EllipticalBar As GrilleBar
    Dim EllipseCenter As System.Drawing.PointF, MndCenter As System.Drawing.PointF

    ' Small radius: (diagonal - (W - H)) / 2 divided by cos(atan(H/W)). Example W 40, H 30:
    ' diagonal 50, (50 - 10)/2 = 20, cos(atan 0.75) = 0.8, giving 25.
    lMjrRadius = (((Math.Sqrt(Math.Pow(BarHeight, 2) + Math.Pow(BarWidth, 2))) - (BarWidth - BarHeight)) / 2) / Math.Cos(Math.Atan(BarHeight / BarWidth))
    ' Large radius: lMjrRadius + (W - lMjrRadius) / sin(2·atan((H - lMjrRadius)/(W -
    ' lMjrRadius))). Example: atan(5/15) doubled is 0.6435 rad, sine 0.6, so 25 + 15/0.6 = 50. The
    ' formula needs BarWidth ≠ lMjrRadius; with W = H the two are equal.
    lMnrRadius = lMjrRadius + (BarWidth - lMjrRadius) / Math.Sin(Math.Atan((BarHeight - lMjrRadius) / (BarWidth - lMjrRadius)) * 2)
    ' Junction angle of the two circles, atan((lMnrRadius - H)/(W - lMjrRadius)); in the example
    ' atan(20/15) ≈ 0.927 rad.
    lMnrAngle = Math.Atan((lMnrRadius - BarHeight) / (BarWidth - lMjrRadius))
    EllipticalBar = New GrilleBar()
    With EllipticalBar
      .GrilleBarType = GrilleBarTypes.cCircularBar

      ' Interior facing is the glass's own facing or, when the glass takes its parent's facing,
      ' the window's. It places the large circle's centre at x = BarStartX + BarWidth and draws
      ' from (X + W, Y + H) to (X, Y); otherwise the centre is at BarStartX and the bar runs from
      ' (X + W, Y) to (X, Y + H). In both cases the centre's y is Y + H - lMnrRadius, e.g. 0 + 30
      ' - 50 = -20.
      If oGlass.GlassFacing = FacingTypes.cInteriorFacing Or (oGlass.GlassFacing = FacingTypes.cFacingOfParent And window.Facing = FacingTypes.cInteriorFacing) Then
        .CenterX = BarStartX + BarWidth
        .CenterY = BarStartY + BarHeight - lMnrRadius
        .DrawEndX = BarStartX
        .DrawEndY = BarStartY
        .DrawStartX = BarStartX + BarWidth
        .DrawStartY = BarStartY + BarHeight
        .EndTouch = True
        .Radius = lMnrRadius
        .StartTouch = True
      Else
        .CenterX = BarStartX
        .CenterY = BarStartY + BarHeight - lMnrRadius
        .DrawEndX = BarStartX
        .DrawEndY = BarStartY + BarHeight
        .DrawStartX = BarStartX + BarWidth
        .DrawStartY = BarStartY
        .EndTouch = True
        .Radius = lMnrRadius
        .StartTouch = True
      End If


    End With
    Dim lGlass As Glass
    If oGlass.GlassFacing = FacingTypes.cInteriorFacing Or (oGlass.GlassFacing = FacingTypes.cFacingOfParent And window.Facing = FacingTypes.cInteriorFacing) Then
      ' MndCenter sits lMjrRadius in from BarStartX at the original BarStartY; both centres are
      ' fixed before the loop, so later changes to BarStartY do not move them.
      MndCenter = New System.Drawing.PointF(BarStartX + lMjrRadius, BarStartY)    'Monodrail Center
      EllipseCenter = New System.Drawing.PointF(BarStartX + BarWidth, BarStartY + BarHeight - lMnrRadius)    'Ellipse Center
      Dim i As Integer
      ' Pass 0 is the daylight glass, pass 1 the surround glass and pass 2 the spacer glass. A
      ' missing layer is skipped. The surround outline needs InternalBarThickness above 0, and the
      ' spacer outline needs exterior grilles drawn with a thickness above 0.
      For i = 0 To 2
        If i = 0 Then
          lGlass = oGlass
        ElseIf i = 1 Then
          lGlass = oSurroundGlass
        ElseIf i = 2 Then
          lGlass = oSpacerGlass
        End If

        If Not IsNothing(lGlass) Then
          ' For a cCurve90 shape BarStartY follows each layer's own DOStartY; since MndCenter
          ' keeps the original BarStartY, the difference becomes the minor-arc offset inside
          ' DrawEllipticalBarSegments, which is 0 otherwise.
          If oGlass.GlassShape = WindowTypes.cCurve90 Then
            BarStartY = lGlass.DOStartY
            BarWidth = lGlass.DOStartX + lGlass.DOWidth - BarStartX
          End If
          If i = 0 Then
            ' Arguments go in crosswise: EllipseCenter with the large radius fills the major slots
            ' and MndCenter with the small radius the minor ones. MndCenter is the left centre and
            ' the right is the empty point, so the right end is cut vertically at the layer's
            ' DOStartX + DOWidth.
            EllipticalBar.GrilleBarSegments = _
                   DrawEllipticalBarSegments(BarStartY, EllipseCenter, lMnrRadius, MndCenter, New System.Drawing.PointF(), lMjrRadius, lMnrAngle, BarThickness, lGlass.DOStartX + lGlass.DOWidth)
          ElseIf i = 1 And JoineryType.InternalBarThickness > 0 Then
            EllipticalBar.GrilleBarSegmentsInternal = _
                  DrawEllipticalBarSegments(BarStartY, EllipseCenter, lMnrRadius, MndCenter, New System.Drawing.PointF(), lMjrRadius, lMnrAngle, JoineryType.InternalBarThickness, lGlass.DOStartX + lGlass.DOWidth)
          ElseIf i = 2 And JoineryType.ExteriorGrilles.DrawGrilleBars And JoineryType.ExteriorGrilles.BarThickness > 0 Then
            EllipticalBar.GrilleBarSegmentsAirSpace = _
                           DrawEllipticalBarSegments(BarStartY, EllipseCenter, lMnrRadius, MndCenter, New System.Drawing.PointF(), lMjrRadius, lMnrAngle, JoineryType.ExteriorGrilles.BarThickness, lGlass.DOStartX + lGlass.DOWidth)

          End If
        End If
      Next i
    Else
      ' Mirrored layout: the small circle's centre is lMjrRadius in from the right edge and the
      ' large centre sits at BarStartX.
      MndCenter = New System.Drawing.PointF(BarStartX + BarWidth - lMjrRadius, BarStartY)    'Monodrail Center
      EllipseCenter = New System.Drawing.PointF(BarStartX, BarStartY + BarHeight - lMnrRadius)    'Ellipse Center
      Dim i As Integer
      For i = 0 To 2
        If i = 0 Then
          lGlass = oGlass
        ElseIf i = 1 Then
          lGlass = oSurroundGlass
        ElseIf i = 2 Then
          lGlass = oSpacerGlass
        End If
        If Not IsNothing(lGlass) Then
          If oGlass.GlassShape = WindowTypes.cCurve90 Then
            BarStartY = lGlass.DOStartY
          End If
          If i = 0 Then
            ' Here MndCenter is the right centre and the left is the empty point, so the left end
            ' is cut vertically at the layer's DOStartX.
            EllipticalBar.GrilleBarSegments = _
                   DrawEllipticalBarSegments(BarStartY, EllipseCenter, lMnrRadius, New System.Drawing.PointF(), MndCenter, lMjrRadius, lMnrAngle, BarThickness, lGlass.DOStartX)
          ElseIf i = 1 And JoineryType.InternalBarThickness > 0 Then
            EllipticalBar.GrilleBarSegmentsInternal = _
                  DrawEllipticalBarSegments(BarStartY, EllipseCenter, lMnrRadius, New System.Drawing.PointF(), MndCenter, lMjrRadius, lMnrAngle, JoineryType.InternalBarThickness, lGlass.DOStartX)
          ElseIf i = 2 And JoineryType.ExteriorGrilles.DrawGrilleBars And JoineryType.ExteriorGrilles.BarThickness > 0 Then
            EllipticalBar.GrilleBarSegmentsAirSpace = _
                  DrawEllipticalBarSegments(BarStartY, EllipseCenter, lMnrRadius, New System.Drawing.PointF(), MndCenter, lMjrRadius, lMnrAngle, JoineryType.ExteriorGrilles.BarThickness, lGlass.DOStartX)

          End If
        End If
      Next i
    End If
    Return EllipticalBar
  End Function
#End Region
#Region "Oval DrawBar"
  ''' <summary>
  ''' Builds a circular-type GrilleBar for a Width by Height oval centred at (DrawCenterX,
  ''' DrawCenterY), with one segment list per layer. With UseStaticBar it mirrors the quarter of
  ''' arcs in StaticBar.Segs into four quadrants. Otherwise it forms the oval from two small side
  ''' arcs and two large arcs whose centres come from GetConnectionPoint applied to lines made by
  ''' GetLine.
  ''' </summary>
  Private Function DrawOval(ByVal oGlass As Glass, ByVal DrawCenterX As Single, _
                            ByVal DrawCenterY As Single, ByVal Width As Single, ByVal Height As Single, _
                            ByVal Barthickness As Single, ByVal oSurroundGlass As Glass, _
                            ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo, _
                            ByVal UseStaticBar As Boolean, ByRef StaticBar As StaticOvalBars) As GrilleBar

    Dim lMndLength As Single
    Dim SegList As SegmentList
    Dim asinTheta As Double
    Dim R As Double
    Dim lBarThickness As Single
    Dim RadiusAngle As Single
    Dim gb As GrilleBar
    Dim BarLeftX As Single    'left X value for barthickness
    Dim BarRightX As Single    'Right X value for BarThickness
    Dim LeftX As Single    'Left X value for grillebar
    Dim RightX As Single    'Right X value for GrilleBar
    Dim BarRadius As Single
    Dim CircularBarStartX As Single, CircularBarStartY As Single
    Dim BarStartY As Single, BarEndY As Single
    Dim line1 As LineSegment
    Dim line2 As LineSegment
    Dim SegDist As Single
    Dim lHalfCircularBarWidth As Single, RadialOffset As Single
    Dim StartX As Single, StartY As Single
    Dim lDistKeyMou As Single, AngleAngleX As Single
    Dim lAngle As Single
    Dim Rmj As Double, BarR As Single, lBarEndY As Double

    Dim lctr As Integer
    Dim RadiusSeg As RadiusSegment
    Dim SkipToNextBarSegment As Boolean
    Dim BarThicknessFactorX As Single, BarThicknessFactorY As Single, _
        loopStart As Integer, _
        loopEnd As Integer, loopIncrement As Integer, ReverseBarSegs As Boolean, _
        AngleAdd As Single, YOffsetAdd As Single
    Dim StaticBarOval As Single
    Dim MaxStaticBarOvalRadius As Single, MinStaticBarOvalRadius As Single
    '************ If ellipse is to center on width of glass, adjust width
    '**************  in calling procedure, such that DrawCenterX is the centerpoint
    '*********************  between the DOEndX and DODrawStartX

    Barthickness = Barthickness
    ' A StaticBar whose Segs is Nothing turns the static path off for this call, so the computed
    ' arcs are used instead.
    If Not IsNothing(StaticBar) Then
      If IsNothing(StaticBar.Segs) Then UseStaticBar = False
    End If
    StaticBarOval = Height / 2
    Width = Width
    Height = Height

    CircularBarStartY = DrawCenterY
    CircularBarStartX = Width / 2

    '----- Determine Radius Of Static Oval Bars that will exceed the cicular bar.
    BarRadius = Math.Sqrt((CircularBarStartX ^ 2) + (StaticBarOval ^ 2))

    '----- Determine Angle of Static Oval Bars at intersection of Static Bar and Circular bar.
    RadiusAngle = PI / 2 - (Math.Atan(StaticBarOval / (Width / 2)))

    '---- Determine Cirular Bar start and end offsets relative to static oval bar.
    lDistKeyMou = Width / 2 - StaticBarOval
    AngleAngleX = Abs(RadiusAngle - PI / 2)
    lMndLength = Abs(Sin(AngleAngleX - PI / 2) * lDistKeyMou)
    If lDistKeyMou < 0 Then
      lMndLength = Width / 2 + lMndLength
    Else
      lMndLength = Width / 2 - lMndLength
    End If
    lMndLength = lMndLength / Cos(AngleAngleX)
    SegDist = lMndLength / 2
    ' Half that length, 10 in the example, puts line1's start at (40 - 0.8·10, 0.6·10) = (32, 6),
    ' heading along RadiusAngle; line2 is the x-axis from the origin.
    StartY = Sin(AngleAngleX) * SegDist
    StartX = Width - Cos(AngleAngleX) * SegDist
    line1 = GetLine(StartX, StartY, RadiusAngle)

    line2 = GetLine(0, 0, 0)
    ' Only the first output, asinTheta, is used here: RightX becomes Width - asinTheta, and
    ' BarLeftX and BarRightX become DrawCenterX ∓ (asinTheta - Width/2), symmetric about the
    ' centre.
    GetConnectionPoint(line1, line2, asinTheta, R)
    BarRightX = asinTheta
    LeftX = Width - asinTheta

    '----calculating the BarLeft and Right X values for calculating start and end angles for Static Oval BarThickness and GrilleBar.
    RightX = LeftX
    LeftX = (Width - RightX * 2) / 2
    BarLeftX = DrawCenterX - LeftX
    BarRightX = DrawCenterX + LeftX


    '------ For mutin handling if the circular bar does not extend to the hub or mutin. Calculation the end angle of the 
    '       BarThickness and GrilleBar
    '-------- Radius of the circular bar starting from Monodrail Intersection to the hub/mutin.
    lAngle = Atan((StaticBarOval - RightX) / (Width / 2 - RightX)) * 2
    ' Large radius from the same two-circle fit as the quarter ellipse, using half sizes and
    ' RightX as the small radius. Example W/2 20, H/2 15, RightX 10: atan(5/10) doubled is 0.927
    ' rad, sine 0.8, so 10 + 10/0.8 = 22.5.
    BarRadius = RightX + (Width / 2 - RightX) / Sin(Atan((StaticBarOval - RightX) / (Width / 2 - RightX)) * 2)

    '----- Determine lines that would exceed the second Horizontal bar.
    line1 = GetLine(BarLeftX, 0, PI - RadiusAngle)

    ' Lines from (BarLeftX, 0) at PI - RadiusAngle and from (BarRightX, 0) at RadiusAngle.
    ' GetConnectionPoint's outputs give the large arcs' centre x (asinTheta) and R. Rmj =
    ' DrawCenterY + R and BarR works out to -R, so lBarEndY = DrawCenterY - R. The two large arcs
    ' are thus centred R either side of DrawCenterY.
    line2 = GetLine(BarRightX, 0, RadiusAngle)
    GetConnectionPoint(line1, line2, asinTheta, R)
    Rmj = R + DrawCenterY
    BarR = DrawCenterY - Rmj
    lBarEndY = DrawCenterY + BarR

    '------ Determine BarThickness and GrilleBar Segments.
    SegList = New SegmentList
    gb = New GrilleBar
    With gb
      .CenterX = DrawCenterX
      .CenterY = DrawCenterY
      .DrawEndX = 0
      .DrawStartX = Width
      .DrawStartY = DrawCenterY
      .DrawEndY = CircularBarStartY
      .StartTouch = True
      .EndTouch = True
      ' The bar's reported radius is the larger of the large arc and RightX; the static path
      ' overrides it below.
      If BarRadius > RightX Then
        .Radius = BarRadius
      Else
        .Radius = RightX
      End If
      .GrilleBarType = GrilleBarTypes.cCircularBar


      ' One pass per layer: 0 daylight, 1 surround, 2 spacer, 3 airspace. Each pass starts a fresh
      ' SegList and is skipped when its layer is absent or has no thickness. Pass 1 writes the
      ' same GrilleBarSegments as pass 0, so with a surround glass its outline replaces the
      ' daylight one.
      For lctr = 0 To 3
        SkipToNextBarSegment = False
        SegList = New SegmentList
        Select Case lctr
          Case 0 'DO Values
            lBarThickness = Barthickness

          Case 1 'Surround
            If Not oSurroundGlass Is Nothing Then
              lBarThickness = Barthickness
            Else
              SkipToNextBarSegment = True
            End If

          ' With a spacer glass the pass uses InternalBarThickness even when it is 0; without one
          ' it runs only if that thickness is above 0.
          Case 2 'Spacer
            If Not oSpacerGlass Is Nothing Then
              lBarThickness = JoineryType.InternalBarThickness
            Else
              If JoineryType.InternalBarThickness > 0 Then
                lBarThickness = JoineryType.InternalBarThickness
              Else
                SkipToNextBarSegment = True
              End If

            End If

          Case 3 'Airspace
            If JoineryType.ExteriorGrilles.DrawGrilleBars And JoineryType.ExteriorGrilles.BarThickness > 0 Then
              lBarThickness = JoineryType.ExteriorGrilles.BarThickness
            Else
              SkipToNextBarSegment = True
            End If
        End Select
        If SkipToNextBarSegment = True Then
        Else

          '---- For Coping Module.
          If UseStaticBar = True Then

            Dim SweepAngle As Single
            Dim SegIndex As Integer
            MaxStaticBarOvalRadius = 0
            MinStaticBarOvalRadius = 999
            '----- Determine Static Bars orientation.
            Select Case JoineryType.StaticOvalBarOrientation
              ' ReverseBarSegs is set when the stored orientation does not match the window's
              ' proportions. It swaps each centre's X and Y offsets below and starts the running
              ' angle at 3PI/2 instead of PI.
              Case staticOvalOrientation.HeightGreaterThanWidth
                If window.Width > window.Height Then
                  ReverseBarSegs = True
                End If
              Case staticOvalOrientation.WidthGreaterThanHeight
                If window.Height > window.Width Then
                  ReverseBarSegs = True
                End If
            End Select

            '---- Determine Sweep angles for Static Oval Bars origninally constructed in CM.
            Dim ChordAngle As Single, _
                Angle As Single = 0, _
                StartAngleIncrement As Single
            Dim StaticSeg As StaticSeg
            Dim MajAxisLen As Single
            Dim MinAxisLen As Single
            Dim lMinCoordinatePair As Single
            Dim lMaxCoordinatePair As Single
            Dim sp1 As Single, sp2 As Single, ep1 As Single, ep2 As Single


            ' Sweeps for the stored quarter: each segment but the last gets |Angle - GetAngle(its
            ' offsets, next segment's offsets)|, with Angle the running total. The last gets PI/2
            ' - Angle, so the sweeps add up to PI/2. They are written into StaticBar.Segs, where
            ' the quadrant loop reads them.
            For SegIndex = 0 To StaticBar.Segs.GetUpperBound(0)
              StaticSeg = StaticBar.Segs(SegIndex)
              lMinCoordinatePair = StaticSeg.XOffset
              lMaxCoordinatePair = StaticSeg.Yoffset
              If SegIndex <> StaticBar.Segs.GetUpperBound(0) Then
                sp2 = StaticBar.Segs(SegIndex + 1).XOffset
                ep2 = StaticBar.Segs(SegIndex + 1).Yoffset
                ChordAngle = GetAngle(lMinCoordinatePair, lMaxCoordinatePair, sp2, ep2)
                ChordAngle = Abs(Angle - ChordAngle)
              Else
                ChordAngle = Math.PI / 2 - Angle
              End If

              Angle += ChordAngle
              StaticBar.Segs(SegIndex).SweepAngle = ChordAngle
            Next
            Dim Quadrant As Integer
            Dim maxctr As Integer
            maxctr = StaticBar.Segs.GetUpperBound(0)
            Dim db As Integer
            ' Keeps this layer's thickness, because lBarThickness is reused for the two outline
            ' passes.
            Dim lLayerBarThickness As Single = lBarThickness

            For db = 0 To 1
              Select Case db
                Case 0 'dryseal

                  ' Pass 0 keeps the stored radii; pass 1 adds the layer's full bar thickness, not
                  ' half of it. SegList therefore holds both outlines.
                  lBarThickness = 0
                Case 1 'barthickness
                  lBarThickness = lLayerBarThickness

              End Select
              '-------------At this point, the total width of the static curve equals the 
              '--------------original static curve.  Now determines the duplicate end offsets
              '------------------------

              StartAngleIncrement = Math.PI
              ' The running start angle restarts for each pass. One quadrant's sweeps total PI/2
              ' and each segment subtracts its own, so four quadrants walk down 2PI, e.g. from PI
              ' through PI/2, 0 and -PI/2 to -PI.
              If ReverseBarSegs Then StartAngleIncrement = 3 * Math.PI / 2
              ' Each quadrant gets ±1 signs (BarThicknessFactorX/Y) that mirror the stored centre
              ' offsets about DrawCenterX and DrawCenterY. Segment order alternates forward and
              ' backward so adjacent quadrants meet at the same stored segment. Quadrants 1 to 4
              ' use (-,+), (+,+), (+,-), (-,-) without reversal, and (-,-), (-,+), (+,+), (+,-)
              ' with it.
              For Quadrant = 1 To 4
                If ReverseBarSegs Then
                  Select Case Quadrant
                    Case 3
                      BarThicknessFactorX = 1
                      BarThicknessFactorY = 1
                      loopStart = 0
                      loopEnd = maxctr
                      loopIncrement = 1

                    Case 2
                      BarThicknessFactorX = -1
                      BarThicknessFactorY = 1
                      loopStart = maxctr
                      loopEnd = 0
                      loopIncrement = -1

                      '---- Added all Case for Static Oval Bar to end at 90 degree angle. 
                    Case 1
                      BarThicknessFactorX = -1
                      BarThicknessFactorY = -1
                      loopStart = 0
                      loopEnd = maxctr
                      loopIncrement = 1

                    Case 4
                      BarThicknessFactorX = 1
                      BarThicknessFactorY = -1
                      loopStart = maxctr
                      loopEnd = 0
                      loopIncrement = -1
                  End Select
                Else
                  Select Case Quadrant
                    Case 2
                      BarThicknessFactorX = 1
                      BarThicknessFactorY = 1
                      loopStart = maxctr
                      loopEnd = 0
                      loopIncrement = -1

                    Case 1
                      BarThicknessFactorX = -1
                      BarThicknessFactorY = 1
                      loopStart = 0
                      loopEnd = maxctr
                      loopIncrement = 1

                    Case 4
                      BarThicknessFactorX = -1
                      BarThicknessFactorY = -1
                      loopStart = maxctr
                      loopEnd = 0
                      loopIncrement = -1

                    Case 3
                      BarThicknessFactorX = 1
                      BarThicknessFactorY = -1
                      loopStart = 0
                      loopEnd = maxctr
                      loopIncrement = 1
                  End Select
                End If

                For SegIndex = loopStart To loopEnd Step loopIncrement
                  StaticSeg = StaticBar.Segs(SegIndex)


                  RadiusSeg = New RadiusSegment
                  If ReverseBarSegs = True Then
                    RadiusSeg.CenterX = DrawCenterX + StaticSeg.Yoffset * BarThicknessFactorX
                    RadiusSeg.CenterY = DrawCenterY + StaticSeg.XOffset * BarThicknessFactorY
                  Else
                    RadiusSeg.CenterX = DrawCenterX + StaticSeg.XOffset * BarThicknessFactorX
                    RadiusSeg.CenterY = DrawCenterY + StaticSeg.Yoffset * BarThicknessFactorY
                  End If

                  ' The arc starts at the lowered running angle and sweeps forward by its own
                  ' SweepAngle, so it ends where the previous arc started.
                  StartAngleIncrement -= StaticSeg.SweepAngle
                  RadiusSeg.StartAngle = StartAngleIncrement
                  RadiusSeg.EndAngle = StaticSeg.SweepAngle
                  RadiusSeg.Radius = StaticSeg.Radius + lBarThickness
                  ' Largest and smallest stored radii over all segments; the minimum starts at
                  ' 999, so it stays 999 unless some radius is smaller.
                  If StaticSeg.Radius > MaxStaticBarOvalRadius Then MaxStaticBarOvalRadius = StaticSeg.Radius
                  If StaticSeg.Radius < MinStaticBarOvalRadius Then MinStaticBarOvalRadius = StaticSeg.Radius
                  ' Negative start angles are brought into 0 to 2PI; e.g. -0.3 becomes about 5.98.
                  Do While RadiusSeg.StartAngle < 0
                    RadiusSeg.StartAngle = RadiusSeg.StartAngle + 2 * CSng(PI)
                  Loop

                  SegList.Add(RadiusSeg)
                Next
              Next
            Next
            '------ Setting Bar Radius to the Static Oval Bar Radius.
            If BarRadius > RightX Then
              gb.Radius = MaxStaticBarOvalRadius
            Else
              gb.Radius = MinStaticBarOvalRadius
            End If
          Else

            '------ Code Starts for  Mutin Handling.
            RadiusSeg = New RadiusSegment
            ' Outer edge, radii plus half the thickness: left small arc from PI - RadiusAngle
            ' sweeping 2·RadiusAngle, large arc at (asinTheta, Rmj) sweeping PI - 2·RadiusAngle,
            ' right small arc, then large arc at lBarEndY. For RadiusAngle 0.927 the sweeps are
            ' 1.855 and 1.287 rad, and two of each total 2PI.
            With RadiusSeg
              .CenterX = BarLeftX
              .CenterY = CircularBarStartY
              .Radius = RightX + (lBarThickness / 2)
              .SegmentType = SegmentTypes.cArc

              '----- Angle of Right Side Static Bar 
              .StartAngle = PI - RadiusAngle
              '------ Determines the contactangle.
              .EndAngle = RadiusAngle * 2
            End With
            SegList.Add(RadiusSeg)

            RadiusSeg = New RadiusSegment
            With RadiusSeg
              .CenterX = asinTheta
              .CenterY = Rmj
              .Radius = BarRadius + lBarThickness / 2
              .SegmentType = SegmentTypes.cArc
              .StartAngle = RadiusAngle
              .EndAngle = PI - RadiusAngle * 2
            End With
            SegList.Add(RadiusSeg)
            RadiusSeg = New RadiusSegment
            With RadiusSeg
              .CenterX = BarRightX
              .CenterY = CircularBarStartY
              .Radius = RightX + (lBarThickness / 2)
              .SegmentType = SegmentTypes.cArc
              .StartAngle = Math.PI * 2 - RadiusAngle
              .EndAngle = RadiusAngle * 2
            End With
            SegList.Add(RadiusSeg)

            RadiusSeg = New RadiusSegment
            With RadiusSeg
              .CenterX = asinTheta
              .CenterY = lBarEndY
              .Radius = BarRadius + (lBarThickness / 2)
              .SegmentType = SegmentTypes.cArc
              .StartAngle = PI + RadiusAngle
              .EndAngle = PI - RadiusAngle * 2
            End With
            SegList.Add(RadiusSeg)
            ' Inner edge, radii minus half the thickness, in reverse order with negative sweeps:
            ' large arc at lBarEndY, right small arc, large arc at Rmj, left small arc. Each
            ' covers the same angles as its outer partner in the opposite direction.
            RadiusSeg = New RadiusSegment
            With RadiusSeg
              .CenterX = asinTheta
              .CenterY = lBarEndY
              .Radius = BarRadius - (lBarThickness / 2)
              .SegmentType = SegmentTypes.cArc
              .StartAngle = Math.PI * 2 - RadiusAngle
              .EndAngle = -(PI - RadiusAngle * 2)
            End With
            SegList.Add(RadiusSeg)

            RadiusSeg = New RadiusSegment
            With RadiusSeg
              .CenterX = BarRightX
              .CenterY = CircularBarStartY
              .Radius = RightX - (lBarThickness / 2)
              .SegmentType = SegmentTypes.cArc
              .StartAngle = RadiusAngle
              .EndAngle = -RadiusAngle * 2
            End With
            SegList.Add(RadiusSeg)
            RadiusSeg = New RadiusSegment
            With RadiusSeg
              .CenterX = asinTheta
              .CenterY = Rmj
              .Radius = BarRadius - (lBarThickness / 2)
              .SegmentType = SegmentTypes.cArc
              .StartAngle = PI - RadiusAngle
              .EndAngle = -(PI - RadiusAngle * 2)
            End With
            SegList.Add(RadiusSeg)
            RadiusSeg = New RadiusSegment
            With RadiusSeg
              .CenterX = BarLeftX
              .CenterY = CircularBarStartY
              .Radius = RightX - (lBarThickness / 2)
              .SegmentType = SegmentTypes.cArc
              .StartAngle = PI + RadiusAngle
              .EndAngle = -RadiusAngle * 2

            End With
            SegList.Add(RadiusSeg)
            lBarEndY = DrawCenterY + BarR
          End If

          ' Spacer outlines go to the internal list and airspace outlines to the airspace list.
          Select Case lctr
            Case 0 'DO Values
              .GrilleBarSegments = SegList
            Case 1 'Surround
              .GrilleBarSegments = SegList
            Case 2 'Spacer
              .GrilleBarSegmentsInternal = SegList

            Case 3 'Airspace
              .GrilleBarSegmentsAirSpace = SegList
          End Select
        End If


      Next
    End With
    Return gb

  End Function
#End Region

  ''' <summary>
  ''' Returns a line five units long from (Startx, Starty) in direction Angle; e.g. (32, 6) at 0.927
  ''' rad ends at (35, 10).
  ''' </summary>
  Private Function GetLine(ByVal Startx As Single, ByVal Starty As Single, ByVal Angle As Single) As LineSegment
    Dim lEndX As Single = Startx + Cos(Angle) * 5
    Dim lEndY As Single = Starty + Sin(Angle) * 5
    Dim lLine As LineSegment = New LineSegment(Startx, Starty, lEndX, lEndY)
    Return lLine
  End Function

  ''' <summary>
  ''' Stores the reordered list in both glass and window.glass so the two refer to the same list; a
  ''' Nothing result leaves both unchanged.
  ''' </summary>
  Public Sub ReorderGlass(Optional ByVal ResetToOriginal As Boolean = False)
    Dim FullGlassList As New GlassList()
    FullGlassList = ReorderGlass(glass, ResetToOriginal)
    If Not IsNothing(FullGlassList) Then
      glass = FullGlassList
      window.glass = FullGlassList
    End If

  End Sub


  ''' <summary>
  ''' The function's name holds its result. With ResetToOriginal it returns OrigWindowGlassList.
  ''' Otherwise CustomReorderGlass decides first. If it returns Nothing, a two-item list comes back
  ''' swapped in a new list ([A, B] becomes [B, A]), and any other count comes back as the same
  ''' list.
  ''' </summary>
  Public Function ReorderGlass(ByVal FullGlassList As GlassList, Optional ByVal ResetToOriginal As Boolean = False) As GlassList
    Dim NewGlassList As GlassList
    If ResetToOriginal = True Then
      ReorderGlass = New GlassList()
      ReorderGlass = OrigWindowGlassList
    Else
      NewGlassList = FullGlassList
      ReorderGlass = CustomReorderGlass(window, NewGlassList)
      If IsNothing(ReorderGlass) Then
        Dim msglen As Integer
        msglen = FullGlassList.Count
        If msglen = 2 Then
          ReorderGlass = New GlassList()
          ReorderGlass.Add(FullGlassList.Item(1))
          ReorderGlass.Add(FullGlassList.Item(0))
        Else
          ReorderGlass = NewGlassList
        End If
      End If
    End If
  End Function
  ''' <summary>
  ''' Acts only when cut-length drawing is requested with a bar thickness above 0. It resets GBList
  ''' and draws the surround around the glass or DO outline chosen by CopingStartPoint. If
  ''' cut-length segments result, it sets GBStructure.Glass to a new Glass carrying oGlass's facing,
  ''' shape, size, start and glass segments, with DO segments and bounds taken from those segments.
  ''' </summary>
  Public Sub GetCutLengthGlass(ByVal oGlass As Glass, ByRef GBStructure As baseGrilleStructure)
    Dim lo As Single, _
        so As Single, _
        ho As Single
    Dim lCutLengthSegments As SegmentList
    lCutLengthSegments = New SegmentList
    Dim lSD As Single, lHD As Single, lSS As Single, lSH As Single, _
        lSNL As SegmentList, lCopingStartPoint As WeltaRia.GrillePattern.GP15.DivisionStartPointEnum
    Dim lNewGI As GrilleBar
    If GBStructure.DrawToCutLength And GBStructure.BarThickness > 0 Then
      lCutLengthSegments = New SegmentList
      GBStructure.GBList = New GrilleBarList
      ' Offsets default to the coping offsets; with a surround they become the surround offsets
      ' from DLO and the three surround widths are set, which otherwise stay 0.
      so = GBStructure.CopingOffsetSill
      lo = GBStructure.CopingOffsetSide
      ho = GBStructure.CopingOffsetHead
      lCopingStartPoint = GBStructure.CopingStartPoint
      With GBStructure
        If lCopingStartPoint = DivisionStartPointEnum.Glass Then
          lSNL = oglass.GlassSegments
        Else
          lSNL = oglass.DOSegments
        End If
        If .SurroundSettings.HasSurround Then
          so = .SurroundSettings.SurroundSillOffsetfromDLO
          lo = .SurroundSettings.SurroundSideOffsetfromDLO
          ho = .SurroundSettings.SurroundHeadOffsetfromDLO
          lSS = .SurroundSettings.SurroundSillWidth
          lSD = .SurroundSettings.SurroundSideWidth
          lSH = .SurroundSettings.SurroundHeadWidth
        End If
        ' DrawSurround runs only on a non-empty outline, receiving lCutLengthSegments; otherwise
        ' GBList stays the empty list created above.
        If Not IsNothing(lSNL) AndAlso lSNL.Count > 0 Then
          .GBList = DrawSurround(lSNL, oglass.GlassShape, _
                                  so, lo, ho, lSS, lSD, lSH, lCutLengthSegments)
        End If
        ' A Glass is built only when lCutLengthSegments holds segments after DrawSurround;
        ' GetOAValues receives them along with the new glass's DOStartX, DOStartY, DOWidth and
        ' DOHeight.
        If lCutLengthSegments.Count > 0 Then
          .Glass = New Glass
          GetOAValues(lCutLengthSegments, .Glass.DOStartX, .Glass.DOStartY, _
                                                  .Glass.DOWidth, .Glass.DOHeight)
          .Glass.GlassFacing = oglass.GlassFacing
          .Glass.GlassSegments = oglass.GlassSegments
          .Glass.GlassShape = oglass.GlassShape
          .Glass.Height = oglass.Height
          .Glass.StartX = oglass.StartX
          .Glass.StartY = oglass.StartY
          .Glass.Width = oglass.Width
          .Glass.DOSegments = lCutLengthSegments

        End If
      End With
    End If
  End Sub

  'Returns the top quadrant point of the small open hub.

  Private Function GetSmallOpenHubTopQuadPoint(ByRef joineryType As JoineryInfo, ByVal oglass As Glass) As Point
    ' Adds SmallOpenHubRadius to the Y of the hub centre from GetSmallOpenHubCenterPoint; e.g.
    ' centre (100, 50) with radius 8 gives (100, 58).
    Dim tRectangle As System.Drawing.RectangleF
    Dim lHubCenterX As Single, lHubCenterY As Single
    Dim lSmallOpenHubY As Single
    Dim lSmallOpenHubX As Single
    Dim lPoint As Point
    Dim TopQuadHubCenter As Point

    lPoint = GetSmallOpenHubCenterPoint(joineryType, oGlass)
    ' When no centre point comes back, X and Y stay 0, so the result is (0, SmallOpenHubRadius).
    If Not IsNothing(lPoint) Then
      lSmallOpenHubX = lPoint.X
      lSmallOpenHubY = lPoint.Y
    End If
    lSmallOpenHubY += joineryType.SmallOpenHubRadius
    lSmallOpenHubX = lSmallOpenHubX
    TopQuadHubCenter = New Point(lSmallOpenHubX, lSmallOpenHubY)
    Return TopQuadHubCenter

  End Function

End Class
