Imports WeltaRia
Imports System.Math
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes

Partial Public Class WindowDrawing
  Inherits GeneratedScript_Drawing




  ''' <summary>
  ''' True when the point is within 0.0001 of the segment and lies between its ends. Example:
  ''' segment (0,0)-(2,2) gives slope 1 and intercept 0, so (1,1) is at distance 0 and is accepted.
  ''' </summary>
  Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean

    Dim B As Double
    Dim A As Double
    Dim DistFromLine As Double
    Dim IsOnLine As Boolean
    Dim SegAngle As Double
    Dim PointAngle As Double
    Dim SegLength As Double
    Dim PointLength As Double

    IsOnLine = False

    'Tolerance, was greater than Poly2d. Needed to reduce it to the poly2d values so that we are not 'slanting' over to a line that goes straight.
    Dim Tol As Double = 0.0001


    'Check if it is a straight line and only slanted in terms of angles and not x's or y's.
    If Abs(LineSeg.EndX - LineSeg.StartX) < Tol Then
      'Vertical line
      DistFromLine = Abs(LineSeg.EndX - oPoint.X)
    Else
      'Y = BX + A
      'Slope
      B = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
      'Y-intercept
      A = ((LineSeg.EndX * LineSeg.StartY) - (LineSeg.StartX * LineSeg.EndY)) / (LineSeg.EndX - LineSeg.StartX)

      'Distance of Point from line minus offsets
      DistFromLine = Abs(oPoint.Y - (B * oPoint.X) - A) / Sqrt(Pow(B, 2) + 1)
    End If

    If DistFromLine < Tol Then
      'First checks if the point lies on the infinite line
      'Then checks if the angle from the line is the same as the angle from the point
      'Then checks if the distance between the points is less than the distance from the point to the end point
      'for the barrel of the angle.
      SegAngle = GetAngle(LineSeg)
      ' The angle from the start to the point must match the segment's angle. This rejects points
      ' on the infinite line that lie behind the start.
      PointAngle = GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)
      If Abs(SegAngle - PointAngle) < Tol Or Abs(Abs(SegAngle - PointAngle) - 2 * Math.PI) < Tol Then
        SegLength = Sqrt(Pow(LineSeg.StartX - LineSeg.EndX, 2) + Pow(LineSeg.StartY - LineSeg.EndY, 2))
        PointLength = Sqrt(Pow(LineSeg.StartX - oPoint.X, 2) + Pow(LineSeg.StartY - oPoint.Y, 2))
        If PointLength > -Tol Then
          ' A point up to Tol past the end still counts as on the segment.
          If PointLength <= SegLength + Tol Then
            IsOnLine = True
          End If
        End If
      Else
        ' When the angles differ, only a point at the start itself is accepted, since its angle
        ' from the start is not meaningful.
        PointLength = Sqrt(Pow(LineSeg.StartX - oPoint.X, 2) + Pow(LineSeg.StartY - oPoint.Y, 2))
        If PointLength <= Tol Then
          IsOnLine = True
        End If
      End If
    End If

    Return IsOnLine

  End Function

  Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean

    Dim CenterLength As Double
    Dim PointAngle As Double
    Dim EndAngle As Double
    Dim SweepAngle As Double
    Dim TestEndAngle As Double
    Dim IsOnArc As Boolean

    Dim Tol As Double = 0.0001
    IsOnArc = False

    'Check if point is on circle
    CenterLength = Sqrt(Pow(RadSeg.CenterX - oPoint.X, 2) + Pow(RadSeg.CenterY - oPoint.Y, 2))
    If Abs(CenterLength - RadSeg.Radius) <= Tol Then
      'Check if point is on the correct side of circle
      PointAngle = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)

      EndAngle = RadSeg.StartAngle
      ' The segment's EndAngle is used as the sweep. A negative sweep is turned into a positive
      ' one by moving the start back. Example: start pi/2 with sweep -pi/2 gives the range 0 to
      ' pi/2.
      SweepAngle = RadSeg.EndAngle
      If SweepAngle < 0 Then
        EndAngle = EndAngle + SweepAngle
        SweepAngle = Abs(SweepAngle)
      End If
      If EndAngle < 0 Then EndAngle = EndAngle + 2 * Math.PI

      'Since the lines are not cut from the DLO, they are extended all the way through the circle.
      'Thus, they may overlap at the end angle farther than they should.
      'This check checks from the Start angle to the end angle and it makes sense
      If PointAngle >= EndAngle - Tol Then
        If PointAngle <= EndAngle + SweepAngle + Tol Then
          'point is on arc
          IsOnArc = True
        End If
      Else
        'the start angle is greater than the point and the end angle
        PointAngle = PointAngle + 2 * Math.PI
        If PointAngle >= EndAngle - Tol Then  'This has the same issue mentioned above.
          If PointAngle <= EndAngle + SweepAngle + Tol Then
            IsOnArc = True
          End If
        End If
      End If
    End If
    'Point is not within circle

    Return IsOnArc

  End Function

  ''' <summary>
  ''' Each segment is paired with the next one, and the last with the first, so the outline is
  ''' treated as closed. Only line-arc or arc-line pairs are trimmed; two lines or two arcs are left
  ''' as they are.
  ''' </summary>
  Private Sub TrimSegments(ByRef oSegs() As CompSegment)

    Dim TrimStart As Boolean
    Dim iSegIdx As Integer
    Dim CurrentSeg As CompSegment
    Dim NextSeg As CompSegment
    Dim ConnectionPoints(1) As Point
    Dim LineSeg As LineSegment
    Dim RadSeg As RadiusSegment
    Dim InitialLineAngle As Double
    Dim FinalLineAngle As Double
    Dim PointOnLine(1) As Boolean
    Dim PointOnArc(1) As Boolean
    Dim BasePoint As Point


    For iSegIdx = 0 To UBound(oSegs)
      If iSegIdx = UBound(oSegs) Then
        NextSeg = oSegs(0)
      Else
        NextSeg = oSegs(iSegIdx + 1)
      End If

      'Determine if the two segments are both either Arcs or Lines
      'If so don't try to trim
      If (oSegs(iSegIdx).Seg.SegmentType = SegmentTypes.Line And NextSeg.Seg.SegmentType = SegmentTypes.Arc) Or _
        (oSegs(iSegIdx).Seg.SegmentType = SegmentTypes.Arc And NextSeg.Seg.SegmentType = SegmentTypes.Line) Then

        'Get trim start data
        If oSegs(iSegIdx).Seg.SegmentType = SegmentTypes.Line Then
          ' TrimStart is True when the line comes first and the arc follows; it is passed to
          ' TrimRadiusSegment as its StartPoint flag.
          TrimStart = True
          LineSeg = oSegs(iSegIdx).LineSeg
          RadSeg = NextSeg.RadSeg
        Else
          TrimStart = False
          LineSeg = NextSeg.LineSeg
          RadSeg = oSegs(iSegIdx).RadSeg
        End If

        'Get the angle of the line before the trim
        InitialLineAngle = GetAngle(LineSeg)

        'Get the two points of interst between the line and the circle
        ReDim ConnectionPoints(1)
        GetLineRadiusConnectionPoints(LineSeg, RadSeg, ConnectionPoints(0), ConnectionPoints(1))

        'Determine which point (if any) is correct
        PointOnLine(0) = False : PointOnLine(1) = False
        PointOnArc(0) = False : PointOnArc(1) = False

        BasePoint = Nothing
        If Not ConnectionPoints(0) Is Nothing And Not ConnectionPoints(1) Is Nothing Then
          'If the points are just slightly off in the collapsing, then set them to be the same
          'If the two connection points are the same then either is correct. No check is necessary

          ConnectionPoints(0).X = Round(ConnectionPoints(0).X, 3)
          ConnectionPoints(0).Y = Round(ConnectionPoints(0).Y, 3)
          ConnectionPoints(1).X = Round(ConnectionPoints(1).X, 3)
          ConnectionPoints(1).Y = Round(ConnectionPoints(1).Y, 3)
          'Connection points are different. Determine which one is correct
          PointOnLine(0) = IsPointOnLine(LineSeg, ConnectionPoints(0))
          PointOnLine(1) = IsPointOnLine(LineSeg, ConnectionPoints(1))
          PointOnArc(0) = IsPointOnArc(RadSeg, ConnectionPoints(0))
          PointOnArc(1) = IsPointOnArc(RadSeg, ConnectionPoints(1))
          ' If both points are on the line, the one that is on the arc is chosen. If both or
          ' neither are on the arc, no point is chosen and this join is left untrimmed.
          If PointOnLine(0) = True And PointOnLine(1) = True Then
            If PointOnArc(0) = True And PointOnArc(1) = False Then
              BasePoint = ConnectionPoints(0)
            ElseIf PointOnArc(0) = False And PointOnArc(1) = True Then
              BasePoint = ConnectionPoints(1)
            End If
          ElseIf PointOnLine(0) = True And PointOnArc(0) = True Then
            BasePoint = ConnectionPoints(0)
          ElseIf PointOnLine(1) = True And PointOnArc(1) = True Then
            BasePoint = ConnectionPoints(1)
          End If
        Else
          'At least one point is nothing meaning we just need to figure out which one is not nothing
          'and hope to God it's on the line and circle
          'Connection points are the same or one is nothing
          If Not ConnectionPoints(0) Is Nothing Then
            BasePoint = ConnectionPoints(0)
          ElseIf Not ConnectionPoints(1) Is Nothing Then
            BasePoint = ConnectionPoints(1)
          End If

        End If

        'If there is a base point then trim the line and radius
        If Not BasePoint Is Nothing Then

          'trim the radius segment
          TrimRadiusSegment(RadSeg, BasePoint, TrimStart)
          TrimLineSegment(LineSeg, BasePoint, Not TrimStart)

          'get the new line angle
          FinalLineAngle = GetAngle(LineSeg)

          'trim the line segment
          If oSegs(iSegIdx).Seg.SegmentType = SegmentTypes.Line Then
            ' The line is written back only if its direction changed by less than pi/180 radians
            ' (one degree).
            If Abs(FinalLineAngle - InitialLineAngle) < 0.017453292519943295 Then
              oSegs(iSegIdx).LineSeg = LineSeg
              oSegs(iSegIdx).Seg = LineSeg
            End If
          Else
            oSegs(iSegIdx).RadSeg = RadSeg
            oSegs(iSegIdx).Seg = RadSeg
          End If

          If NextSeg.Seg.SegmentType = SegmentTypes.Line Then
            If Abs(FinalLineAngle - InitialLineAngle) < 0.017453292519943295 Then
              NextSeg.LineSeg = LineSeg
              NextSeg.Seg = LineSeg
            End If
          Else
            NextSeg.RadSeg = RadSeg
            NextSeg.Seg = RadSeg
          End If

        End If
      End If

      oSegs(iSegIdx) = oSegs(iSegIdx)
      ' NextSeg is stored back into the array so its changes carry into the next pass. On the last
      ' pass it is stored into element 0, which was already processed as the first current
      ' segment.
      If iSegIdx = UBound(oSegs) Then
        oSegs(0) = NextSeg
      Else
        oSegs(iSegIdx + 1) = NextSeg
      End If

    Next

  End Sub

  Private Sub TrimLineSegment(ByRef oLine As LineSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)

    Dim tempLine As LineSegment

    If StartPoint = True Then
      tempLine = New LineSegment(oPoint.X, oPoint.Y, oLine.EndX, oLine.EndY)
    Else
      tempLine = New LineSegment(oLine.StartX, oLine.StartY, oPoint.X, oPoint.Y)
    End If

    oLine = tempLine

  End Sub

  ''' <summary>
  ''' EndAngle of a RadiusSegment is treated as the sweep, not an absolute angle. The arc is rebuilt
  ''' from the point's angle about the center, and the caller's reference is replaced with the new
  ''' segment.
  ''' </summary>
  Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)

    Dim TotalEndAngle As Double
    Dim StartOffset As Double
    Dim EndAngle As Double
    Dim StartAngle As Double
    Dim TempRadSeg As RadiusSegment

    'in order to get the ending angle we have to add the start angle and the sweep
    'angle but have to account for the arcs are always defined in a CCW direction

    StartAngle = oRad.StartAngle
    ' A negative start is moved up one full turn so that start plus sweep and the wrap checks
    ' below work on the same range.
    If StartAngle < 0 Then
      StartAngle = StartAngle + 2 * Math.PI
    End If

    EndAngle = oRad.EndAngle

    TotalEndAngle = StartAngle + EndAngle

    'find the trimmed angle
    StartOffset = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)

    If StartPoint = False Then

      ' When StartPoint is False the arc keeps its end (start plus sweep) and now begins at the
      ' point. If the sweep is positive and the point's angle lies more than 0.0001 past that end,
      ' the point's angle is taken one turn lower. Example: start pi/2, sweep pi gives end 3pi/2;
      ' a point at pi gives start pi and sweep pi/2.
      If EndAngle > 0 And TotalEndAngle - StartOffset <= -0.0001 Then
        StartOffset = StartOffset - 2 * Math.PI
      End If

      'adjust the sweep angle based on the trimmed angle
      EndAngle = TotalEndAngle - StartOffset

      TempRadSeg = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, StartOffset, EndAngle)
    Else
      ' When StartPoint is True the arc keeps its start and now ends at the point. A point angle
      ' below the start is taken one turn higher. Example: start 3pi/2, point at pi/4 becomes
      ' 9pi/4, so the sweep is 3pi/4.
      If EndAngle > 0 And StartOffset - StartAngle <= -0.0001 Then
        StartOffset = StartOffset + 2 * Math.PI
      End If

      'adjust the sweep angle based on the trimmed angle
      EndAngle = StartOffset - StartAngle

      TempRadSeg = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, StartAngle, EndAngle)
    End If

    oRad = TempRadSeg

  End Sub


  '*******************************************************************************************
  '  DrawSurround
  '  This subroutine shall be used to draw the tracks.
  '  Parameters
  '  oSegs:   These shall be the Outer Seg collection 
  '  oLayer:  Here we pass the layer
  '  oFill:   Here we pass the priemfill for the surround
  '  SurroundSillOffsetfromDLO:   Sill Offset from Outer Seg
  '  SurroundSideOffsetfromDLO:   Side Offset from Outer Seg
  '  SurroundHeadOffsetfromDLO:   Head Offset from Outer Seg
  '  SurroundSillWidth:           Sill Width
  '  SurroundSideWidth:           Side Width
  '  SurroundHeadWidth:           Head Width
  '*******************************************************************************************
  Private Sub DrawSurround(ByRef oSegs() As CompSegment, ByRef oLayer As LayerContainer, ByRef oFill As PrimeFill, _
                           ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, _
                           ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByVal oGlass As Glass = Nothing)
    Dim Comp As CompSettings

    Dim EndAngle As Double
    Dim StartAngle As Double
    Dim SweepAngle As Double
    Dim LoopIdx As Integer
    Dim SurrISComps() As CompSegment
    Dim SurrOSComps() As CompSegment
    Dim SurroundRegion As DrawRegion
    Dim OldSurrOSComps() As CompSegment

    ' The first pass uses the negated offsets. The second pass uses width minus offset. Example:
    ' offset 0.5 and width 2 give -0.5 for the first pass and 1.5 for the second.
    Comp.HeadO = SurroundHeadOffsetfromDLO * -1
    Comp.LeftSideO = SurroundSideOffsetfromDLO * -1
    Comp.RightSideO = SurroundSideOffsetfromDLO * -1
    Comp.SillO = SurroundSillOffsetfromDLO * -1

    OldSurrOSComps = CalcCompLengths(oSegs, Comp)

    'Recopy array
    For LoopIdx = 0 To UBound(OldSurrOSComps)
      ReDim Preserve SurrISComps(LoopIdx)
      'added on 1/28/08
      'create the end and start points
      SurrISComps(LoopIdx).EndPoint = New Point
      ' Fresh points are created so the copy holds its own start and end coordinates.
      SurrISComps(LoopIdx).StartPoint = New Point
      SurrISComps(LoopIdx).JoineryEndAngle = OldSurrOSComps(LoopIdx).JoineryEndAngle
      SurrISComps(LoopIdx).EndPoint.X = OldSurrOSComps(LoopIdx).EndPoint.X
      SurrISComps(LoopIdx).EndPoint.Y = OldSurrOSComps(LoopIdx).EndPoint.Y
      SurrISComps(LoopIdx).ISRadius = OldSurrOSComps(LoopIdx).ISRadius
      SurrISComps(LoopIdx).Orientation = OldSurrOSComps(LoopIdx).Orientation
      SurrISComps(LoopIdx).OSRadius = OldSurrOSComps(LoopIdx).OSRadius
      SurrISComps(LoopIdx).JoineryStartAngle = OldSurrOSComps(LoopIdx).JoineryStartAngle
      SurrISComps(LoopIdx).StartPoint.X = OldSurrOSComps(LoopIdx).StartPoint.X
      SurrISComps(LoopIdx).StartPoint.Y = OldSurrOSComps(LoopIdx).StartPoint.Y
      SurrISComps(LoopIdx).RadiusEndAngle = OldSurrOSComps(LoopIdx).RadiusEndAngle
      SurrISComps(LoopIdx).RadiusStartAngle = OldSurrOSComps(LoopIdx).RadiusStartAngle
      SurrISComps(LoopIdx).RadiusSweepAngle = OldSurrOSComps(LoopIdx).RadiusSweepAngle
      SurrISComps(LoopIdx).LineSeg = OldSurrOSComps(LoopIdx).LineSeg
      SurrISComps(LoopIdx).RadSeg = OldSurrOSComps(LoopIdx).RadSeg
    Next

    'Recopy the OAX,Y, Width, and Length into the Inner Seg.
    'Added on 1/28/08
    SurrISComps(0).OAWidth = OldSurrOSComps(0).OAWidth
    SurrISComps(0).OAHeight = OldSurrOSComps(0).OAHeight
    SurrISComps(0).OAStartX = OldSurrOSComps(0).OAStartX
    SurrISComps(0).OAStartY = OldSurrOSComps(0).OAStartY

    ' When the first pass returned a different number of segments, the second pass is built from
    ' that result, and the caller's oSegs (ByRef) is replaced with it.
    If UBound(oSegs) = UBound(OldSurrOSComps) Then
      Comp.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
      Comp.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
      Comp.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
      Comp.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
    Else
      Comp.HeadO = SurroundHeadWidth
      Comp.LeftSideO = SurroundSideWidth
      Comp.RightSideO = SurroundSideWidth
      Comp.SillO = SurroundSillWidth
      oSegs = OldSurrOSComps
    End If

    SurrOSComps = CalcCompLengths(oSegs, Comp)

    'If the parameters are not nothing, then we are checking to see if the glass exists
    'to stretch the glass into the outer surround
    If oGlass IsNot Nothing Then

      oGlass.DOStartX = SurrISComps(0).OAStartX
      oGlass.DOStartY = SurrISComps(0).OAStartY
      oGlass.DOWidth = SurrISComps(0).OAWidth
      oGlass.DOHeight = SurrISComps(0).OAHeight

    End If

    For LoopIdx = 0 To UBound(SurrISComps)
      If Not SurrISComps Is Nothing And Not SurrOSComps Is Nothing Then
        ' The outer array must have at least as many elements as the inner array, or no region is
        ' drawn for this index.
        If SurrOSComps.Length > UBound(SurrISComps) And SurrISComps.Length > UBound(SurrISComps) Then
          SurroundRegion = New DrawRegion(oFill)
          ' The outer arc runs forward from its start, and the inner arc runs back from its end
          ' with negated sweep. With the two joining lines this gives one closed ring piece for
          ' the fill.
          If SurrISComps(LoopIdx).OSRadius > 0 Then
            SurrOSComps(LoopIdx).RadSeg.Radius = SurrOSComps(LoopIdx).OSRadius
            SurrISComps(LoopIdx).RadSeg.Radius = SurrISComps(LoopIdx).OSRadius
            EndAngle = SurrOSComps(LoopIdx).RadiusEndAngle
            StartAngle = SurrOSComps(LoopIdx).RadiusStartAngle
            SweepAngle = SurrOSComps(LoopIdx).RadiusSweepAngle
            SurroundRegion.AddArc(SurrOSComps(LoopIdx).RadSeg.CenterX, SurrOSComps(LoopIdx).RadSeg.CenterY, _
                                  SurrOSComps(LoopIdx).OSRadius, StartAngle, SweepAngle)
            SurroundRegion.AddLine(SurrOSComps(LoopIdx).EndPoint.X, SurrOSComps(LoopIdx).EndPoint.Y, SurrISComps(LoopIdx).EndPoint.X, SurrISComps(LoopIdx).EndPoint.Y)
            EndAngle = SurrISComps(LoopIdx).RadiusEndAngle
            StartAngle = SurrISComps(LoopIdx).RadiusStartAngle
            SweepAngle = SurrISComps(LoopIdx).RadiusSweepAngle

            SurroundRegion.AddArc(SurrISComps(LoopIdx).RadSeg.CenterX, SurrISComps(LoopIdx).RadSeg.CenterY, _
                                  SurrISComps(LoopIdx).OSRadius, EndAngle, -SweepAngle)
            SurroundRegion.AddLine(SurrISComps(LoopIdx).StartPoint.X, SurrISComps(LoopIdx).StartPoint.Y, _
                                   SurrOSComps(LoopIdx).StartPoint.X, SurrOSComps(LoopIdx).StartPoint.Y)
            ' Each inner edge is appended to the glass's DOSegments, using the inner arc's start
            ' and sweep.
            If oGlass IsNot Nothing Then
              oGlass.DOSegments.AddRadiusSegment(SurrISComps(LoopIdx).RadSeg.Radius, SurrISComps(LoopIdx).RadSeg.CenterX, SurrISComps(LoopIdx).RadSeg.CenterY, StartAngle, SweepAngle)
            End If
          Else
            If SurrOSComps IsNot Nothing Then
              'Add the lines
              'starting with the current region's outer surround line
              SurroundRegion.AddLine(SurrOSComps(LoopIdx).StartPoint.X, SurrOSComps(LoopIdx).StartPoint.Y, SurrOSComps(LoopIdx).EndPoint.X, SurrOSComps(LoopIdx).EndPoint.Y)

              'we're now adding a line from the outer surround line
              'down to the end of the inner surround line
              SurroundRegion.AddLine(SurrOSComps(LoopIdx).EndPoint.X, SurrOSComps(LoopIdx).EndPoint.Y, SurrISComps(LoopIdx).EndPoint.X, SurrISComps(LoopIdx).EndPoint.Y)
              'next adding the inner line of the surround region
              SurroundRegion.AddLine(SurrISComps(LoopIdx).EndPoint.X, SurrISComps(LoopIdx).EndPoint.Y, SurrISComps(LoopIdx).StartPoint.X, SurrISComps(LoopIdx).StartPoint.Y)
              'finally adding a line from the end of the inner surround to the beginning of the
              ' Outer surround to close it up                      
              SurroundRegion.AddLine(SurrISComps(LoopIdx).StartPoint.X, SurrISComps(LoopIdx).StartPoint.Y, SurrOSComps(LoopIdx).StartPoint.X, SurrOSComps(LoopIdx).StartPoint.Y)
            End If
            If oGlass IsNot Nothing Then
              oGlass.DOSegments.AddLineSegment(SurrISComps(LoopIdx).StartPoint.X, SurrISComps(LoopIdx).StartPoint.Y, SurrISComps(LoopIdx).EndPoint.X, SurrISComps(LoopIdx).EndPoint.Y)
            End If
          End If
          oLayer.AddPrime(SurroundRegion)
        End If
      End If
    Next

  End Sub


  '*******************************************************************************************
  '  DrawSurround
  '  This subroutine shall be used to draw the tracks. However, the register call this funtions
  '  with the window object. Thus, we made calls to this function for both the sash and 
  '  the window. Thus, we need to have two versions of this function. 
  '  
  '*******************************************************************************************
  Private Function DrawSurround(ByVal oGlass As Glass, ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
                                ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

    ' Uses the glass's DOSegments and shape as the outline.
    Return DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)

  End Function

  ''' <summary>
  ''' Returns one Mullion bar for each inner segment that has a matching outer segment. ISSurround
  ''' is only filled when the caller passes a non-Nothing list, and it is then replaced, not
  ''' appended to.
  ''' </summary>
  Private Function DrawSurround(ByVal oSegList As SegmentList, ByVal Shape As WindowTypes, ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
                                ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

    Dim LoopIdx As Integer
    Dim OurterSurbrounSegs() As CompSegment
    Dim InnerSurroundSegs() As CompSegment
    Dim Offset As CompSettings
    Dim EndAngle As Double
    Dim StartAngle As Double
    Dim SweepAngle As Double
    Dim LoopIdx2 As Integer
    Dim InnerSurroundIndex As Integer
    Dim SurroundGrilleBar As GrilleBar
    Dim DonutSegs() As CompSegment
    Dim StartLineAngle As Double
    Dim EndLineAngle As Double
    Dim SurroundList As SegmentList
    Dim OuterSurroundToUse() As CompSegment
    Dim ISSurroundSegs() As CompSegment
    Dim SurrRadSeg As RadiusSegment

    Dim DLOList As New GrilleBarList

    ReDim OurterSurbrounSegs(oSegList.Count - 1)
    OurterSurbrounSegs = GetCompSegments(oSegList, Shape, FacingTypes.Inside)
    ' With no segments, an empty list is returned and ISSurround is left as it is.
    If OurterSurbrounSegs Is Nothing Then Return DLOList

    Offset.HeadO = SurroundHeadOffset * -1
    Offset.SideO = SurroundSideOffset * -1
    Offset.SillO = SurroundSillOffset * -1
    InnerSurroundSegs = CalcCompLengths(OurterSurbrounSegs, Offset)
    'Recopy array
    If Not IsNothing(InnerSurroundSegs) Then
      For LoopIdx = 0 To UBound(InnerSurroundSegs)
        ReDim Preserve DonutSegs(LoopIdx)
        'added on 1/28/08
        'create the end and start points
        DonutSegs(LoopIdx).EndPoint = New Point
        DonutSegs(LoopIdx).StartPoint = New Point
        DonutSegs(LoopIdx).JoineryEndAngle = InnerSurroundSegs(LoopIdx).JoineryEndAngle
        DonutSegs(LoopIdx).EndPoint.X = InnerSurroundSegs(LoopIdx).EndPoint.X
        DonutSegs(LoopIdx).EndPoint.Y = InnerSurroundSegs(LoopIdx).EndPoint.Y
        DonutSegs(LoopIdx).ISRadius = InnerSurroundSegs(LoopIdx).ISRadius
        DonutSegs(LoopIdx).Orientation = InnerSurroundSegs(LoopIdx).Orientation
        DonutSegs(LoopIdx).OSRadius = InnerSurroundSegs(LoopIdx).OSRadius
        DonutSegs(LoopIdx).JoineryStartAngle = InnerSurroundSegs(LoopIdx).JoineryStartAngle
        DonutSegs(LoopIdx).StartPoint.X = InnerSurroundSegs(LoopIdx).StartPoint.X
        DonutSegs(LoopIdx).StartPoint.Y = InnerSurroundSegs(LoopIdx).StartPoint.Y
        DonutSegs(LoopIdx).RadiusEndAngle = InnerSurroundSegs(LoopIdx).RadiusEndAngle
        DonutSegs(LoopIdx).RadiusStartAngle = InnerSurroundSegs(LoopIdx).RadiusStartAngle
        DonutSegs(LoopIdx).RadiusSweepAngle = InnerSurroundSegs(LoopIdx).RadiusSweepAngle
        DonutSegs(LoopIdx).LineSeg = InnerSurroundSegs(LoopIdx).LineSeg
        DonutSegs(LoopIdx).RadSeg = InnerSurroundSegs(LoopIdx).RadSeg
      Next
    End If
    'Now we will calculate the section comps
    Offset = Nothing
    Offset.HeadO = SurroundHeadWidth - SurroundHeadOffset
    Offset.SideO = SurroundSideWidth - SurroundSideOffset
    Offset.SillO = SurroundSillWidth - SurroundSillOffset

    OuterSurroundToUse = CalcCompLengths(OurterSurbrounSegs, Offset)

    If Not IsNothing(DonutSegs) Then
      For LoopIdx = 0 To UBound(DonutSegs)
        SurroundGrilleBar = New GrilleBar
        InnerSurroundIndex = -1
        ' Arcs are matched by center, within 0.015625 in both X and Y. Lines are matched by
        ' direction, within 0.15625 radians. The first match wins.
        If DonutSegs(LoopIdx).OSRadius > 0 Then   'It is an arc
          For LoopIdx2 = 0 To UBound(OuterSurroundToUse)
            If OuterSurroundToUse(LoopIdx2).OSRadius > 0 Then    'It is an arc
              'check if they are the same radius segment
              If (Abs(DonutSegs(LoopIdx).RadSeg.CenterX - OuterSurroundToUse(LoopIdx2).RadSeg.CenterX) <= 0.015625) AndAlso _
              (Abs(DonutSegs(LoopIdx).RadSeg.CenterY - OuterSurroundToUse(LoopIdx2).RadSeg.CenterY) <= 0.015625) Then  'same center point
                InnerSurroundIndex = LoopIdx2
                Exit For
              End If
            End If
          Next
        Else  'is a line
          StartLineAngle = GetAngle(DonutSegs(LoopIdx).LineSeg)
          For LoopIdx2 = 0 To UBound(OuterSurroundToUse)
            If OuterSurroundToUse(LoopIdx2).OSRadius <= 0 Then    'It is an line
              EndLineAngle = GetAngle(OuterSurroundToUse(LoopIdx2).LineSeg)
              If Abs(StartLineAngle - EndLineAngle) <= 0.15625 OrElse Abs(StartLineAngle - EndLineAngle) >= 2 * Math.PI - 0.15625 Then
                InnerSurroundIndex = LoopIdx2
                Exit For
              End If
            End If
          Next
        End If
        'Check if all is well
        If InnerSurroundIndex < 0 Then GoTo NextIDX
        If InnerSurroundIndex <= UBound(OuterSurroundToUse) Then
          If Not DonutSegs(LoopIdx).RadSeg Is Nothing And Not OuterSurroundToUse(InnerSurroundIndex).RadSeg Is Nothing Then  'It is an arc
            ' Arcs whose outer and inner radii are equal within 0.0001 add no segments, so no bar
            ' is added for them.
            If Not Abs(OuterSurroundToUse(InnerSurroundIndex).OSRadius - DonutSegs(LoopIdx).OSRadius) < 0.0001 Then
              'If we are create a regions, these are the only options
              OuterSurroundToUse(InnerSurroundIndex).RadSeg.Radius = OuterSurroundToUse(InnerSurroundIndex).OSRadius
              DonutSegs(LoopIdx).RadSeg.Radius = DonutSegs(LoopIdx).OSRadius

              EndAngle = OuterSurroundToUse(InnerSurroundIndex).RadiusEndAngle
              StartAngle = OuterSurroundToUse(InnerSurroundIndex).RadiusStartAngle
              SweepAngle = OuterSurroundToUse(InnerSurroundIndex).RadiusSweepAngle
              SurroundGrilleBar.CenterX = OuterSurroundToUse(InnerSurroundIndex).RadSeg.CenterX
              SurroundGrilleBar.CenterY = OuterSurroundToUse(InnerSurroundIndex).RadSeg.CenterY
              SurroundGrilleBar.EndRad = StartAngle
              SurroundGrilleBar.Radius = OuterSurroundToUse(InnerSurroundIndex).RadSeg.Radius
              SurroundGrilleBar.StartRad = EndAngle
              SurroundGrilleBar.DrawEndX = DonutSegs(LoopIdx).EndPoint.X
              SurroundGrilleBar.DrawEndY = DonutSegs(LoopIdx).EndPoint.Y
              SurroundGrilleBar.DrawStartX = DonutSegs(LoopIdx).StartPoint.X
              SurroundGrilleBar.DrawStartY = DonutSegs(LoopIdx).StartPoint.Y

              'If the start rad = 0  and the sweep angle = 2 pi then we need to add two radius segments
              'because of display code.
              If Abs(StartAngle) < 0.017453292519943295 AndAlso Abs(SweepAngle - 2 * Math.PI) < 0.017453292519943295 Then
                '1. The outer segment
                SurroundGrilleBar.GrilleBarSegments.Add(New RadiusSegment(OuterSurroundToUse(InnerSurroundIndex).OSRadius, OuterSurroundToUse(InnerSurroundIndex).RadSeg.CenterX, OuterSurroundToUse(InnerSurroundIndex).RadSeg.CenterY, 0, 6.28144F))
                '2. The Inner segment
                SurroundGrilleBar.GrilleBarSegments.Add(New RadiusSegment(DonutSegs(LoopIdx).ISRadius, DonutSegs(LoopIdx).RadSeg.CenterX, DonutSegs(LoopIdx).RadSeg.CenterY, 0, 6.28144F))

              End If
              ' Otherwise the bar is a closed outline: outer arc forward, line to the inner end,
              ' inner arc backward, then a line back to the outer start.
              If SurroundGrilleBar.GrilleBarSegments.Count = 0 Then
                SurroundGrilleBar.GrilleBarSegments.Add(New RadiusSegment(OuterSurroundToUse(InnerSurroundIndex).OSRadius, OuterSurroundToUse(InnerSurroundIndex).RadSeg.CenterX, OuterSurroundToUse(InnerSurroundIndex).RadSeg.CenterY, StartAngle, SweepAngle))
                SurroundGrilleBar.GrilleBarSegments.Add(New LineSegment(OuterSurroundToUse(InnerSurroundIndex).EndPoint.X, OuterSurroundToUse(InnerSurroundIndex).EndPoint.Y, DonutSegs(LoopIdx).EndPoint.X, DonutSegs(LoopIdx).EndPoint.Y))
                EndAngle = DonutSegs(LoopIdx).RadiusEndAngle
                StartAngle = DonutSegs(LoopIdx).RadiusStartAngle
                SweepAngle = DonutSegs(LoopIdx).RadiusSweepAngle
                SurroundGrilleBar.GrilleBarSegments.Add(New RadiusSegment(DonutSegs(LoopIdx).ISRadius, DonutSegs(LoopIdx).RadSeg.CenterX, DonutSegs(LoopIdx).RadSeg.CenterY, EndAngle, -SweepAngle))
                SurroundGrilleBar.GrilleBarSegments.Add(New LineSegment(DonutSegs(LoopIdx).StartPoint.X, DonutSegs(LoopIdx).StartPoint.Y, OuterSurroundToUse(InnerSurroundIndex).StartPoint.X, OuterSurroundToUse(InnerSurroundIndex).StartPoint.Y))
              End If
            End If
          Else
            If Not DonutSegs(LoopIdx).LineSeg Is Nothing And Not OuterSurroundToUse(InnerSurroundIndex).LineSeg Is Nothing Then 'It is a line
              SurroundGrilleBar.DrawStartX = DonutSegs(LoopIdx).LineSeg.StartX
              SurroundGrilleBar.DrawStartY = DonutSegs(LoopIdx).LineSeg.StartY
              SurroundGrilleBar.DrawEndX = DonutSegs(LoopIdx).LineSeg.EndX
              SurroundGrilleBar.DrawEndY = DonutSegs(LoopIdx).LineSeg.EndY
              SurroundGrilleBar.GrilleBarSegments.Add(New LineSegment(OuterSurroundToUse(InnerSurroundIndex).StartPoint.X, OuterSurroundToUse(InnerSurroundIndex).StartPoint.Y, OuterSurroundToUse(InnerSurroundIndex).EndPoint.X, OuterSurroundToUse(InnerSurroundIndex).EndPoint.Y))
              SurroundGrilleBar.GrilleBarSegments.Add(New LineSegment(OuterSurroundToUse(InnerSurroundIndex).EndPoint.X, OuterSurroundToUse(InnerSurroundIndex).EndPoint.Y, DonutSegs(LoopIdx).EndPoint.X, DonutSegs(LoopIdx).EndPoint.Y))
              SurroundGrilleBar.GrilleBarSegments.Add(New LineSegment(DonutSegs(LoopIdx).EndPoint.X, DonutSegs(LoopIdx).EndPoint.Y, DonutSegs(LoopIdx).StartPoint.X, DonutSegs(LoopIdx).StartPoint.Y))
              SurroundGrilleBar.GrilleBarSegments.Add(New LineSegment(DonutSegs(LoopIdx).StartPoint.X, DonutSegs(LoopIdx).StartPoint.Y, OuterSurroundToUse(InnerSurroundIndex).StartPoint.X, OuterSurroundToUse(InnerSurroundIndex).StartPoint.Y))
            End If
          End If
          SurroundGrilleBar.GrilleBarType = GrilleBarTypes.Mullion
          ' Bars with no segments are dropped from the result.
          If SurroundGrilleBar.GrilleBarSegments.Count > 0 Then DLOList.Add(SurroundGrilleBar)
        End If
NextIDX:
      Next
    End If

    'added 2/8/08
    'Setting the ISSurround List
    If ISSurround IsNot Nothing Then
      SurroundList = New SegmentList
      ' A negative side width makes the outer set serve as the inner surround.
      If SurroundSideWidth < 0 Then
        ISSurroundSegs = OuterSurroundToUse
      Else
        ISSurroundSegs = DonutSegs
      End If
      If Not IsNothing(ISSurroundSegs) Then
        For LoopIdx = 0 To UBound(ISSurroundSegs)
          If ISSurroundSegs(LoopIdx).OSRadius > 0 Then  'It is an arc
            'build a radiussegment and add it to the segment list to add to the iit1 list.
            EndAngle = ISSurroundSegs(LoopIdx).RadiusEndAngle
            StartAngle = ISSurroundSegs(LoopIdx).RadiusStartAngle
            SweepAngle = ISSurroundSegs(LoopIdx).RadiusSweepAngle
            ' The start is end minus sweep. Example: end 3pi/2 and sweep pi give start pi/2.
            SurrRadSeg = New RadiusSegment(ISSurroundSegs(LoopIdx).OSRadius, ISSurroundSegs(LoopIdx).RadSeg.CenterX, _
                                           ISSurroundSegs(LoopIdx).RadSeg.CenterY, EndAngle - SweepAngle, SweepAngle)
            ' A segment starting near -2pi with a sweep near 2pi is stored as start 0 with sweep
            ' 6.28144.
            If System.Math.Abs(-SurrRadSeg.StartAngle - 2 * Math.PI) < 0.017453292519943295 And System.Math.Abs(SurrRadSeg.EndAngle - 2 * Math.PI) < 0.017453292519943295 Then
              SurrRadSeg.StartAngle = 0
              SurrRadSeg.EndAngle = 6.28144F
            End If
            SurroundList.Add(SurrRadSeg)
          Else
            SurroundList.Add(New LineSegment(ISSurroundSegs(LoopIdx).StartPoint.X, ISSurroundSegs(LoopIdx).StartPoint.Y, ISSurroundSegs(LoopIdx).EndPoint.X, ISSurroundSegs(LoopIdx).EndPoint.Y))
          End If
        Next
      End If

      ISSurround = SurroundList
    End If

    Return DLOList



  End Function


End Class
