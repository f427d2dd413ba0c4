' Finds where two grille bars meet and what angle a bar's ends are cut at, for a bill of
' materials. GetConnectionLoc sorts the pair by bar type (vertical, horizontal, diagonal, ellipse
' or arc). It works out the crossing point by line or circle geometry and returns it as a
' two-element {X, Y} array, with {-1,-1} meaning no connection. GetCutAngle takes the pair of
' bounding segments that GetParallelLines gives for a bar and turns them into start and end cut
' angles in radians. The GetAngle overloads give the bearing of a ray from its start point, and
' the arc-to-arc branch uses it to test whether a found point lies within an arc's sweep.
Imports System, System.Collections
Imports WeltaRia

Partial Public Class BillOfMaterials
  Inherits GeneratedScript_BillOfMaterials

#Region "Variable Declarations"
#End Region
#Region "Public Methods"
  ''' <summary>
  ''' Returns {X, Y} of the joint, or {-1,-1} when the bars don't meet. StemT shifts the result by
  ''' half a stem width to one side of the crossing bar. RStemT widens or shrinks the radius used in
  ''' the curved cases. GrilleT sets how far apart the bars may be and still count as overlapping.
  ''' </summary>
  Public Function GetConnectionLoc(ByVal GrilleBar1 As WeltaRia.GrilleBar, _
                                   ByVal GrilleBar2 As WeltaRia.GrilleBar, _
                                   ByVal GrilleT As Single, _
                                   Optional ByVal StemT As Single = 0, _
                                   Optional ByVal RStemT As Single = 0) As Single()
    'this method will return the point that 2 bars should connect
    'if the bars don't overlap then it returns {-1,-1}
    Dim oRadiusSegment, oRadius2 As RadiusSegment
    Dim Theta As Double
    Dim TempConnection(1) As Single
    ' -1 is the "no connection" sentinel. Every branch that finds nothing leaves both entries at
    ' -1.
    TempConnection(0) = -1
    TempConnection(1) = -1

    ' When a diagonal is paired with a horizontal or vertical bar, the two are swapped so that the
    ' diagonal becomes GrilleBar1 and the diagonal branch below handles the pair. The end-distance
    ' check at the bottom then applies to the diagonal.
    If GrilleBar2.GrilleBarType = GrilleBarTypes.Diagonal _
    And (GrilleBar1.GrilleBarType = GrilleBarTypes.Horizontal _
    Or GrilleBar1.GrilleBarType = GrilleBarTypes.Vertical) Then
      Dim oTempGB As GrilleBar = CType(GrilleBar1.CloneMe, GrilleBar)
      GrilleBar1 = GrilleBar2.CloneMe
      GrilleBar2 = CType(oTempGB.CloneMe, GrilleBar)
    End If

    Dim GrilleBar1Type As GrilleBarTypes
    ' An arc with a positive radius is handled as an ellipse. A zero or negative radius means a
    ' straight piece, so it is classed by comparing its endpoints rounded to 4 decimals.
    If GrilleBar1.GrilleBarType = GrilleBarTypes.Arc Then
      If GrilleBar1.Radius > 0 Then
        GrilleBar1Type = GrilleBarTypes.Ellipse
      Else
        If Math.Round(GrilleBar1.DrawStartX, 4) = Math.Round(GrilleBar1.DrawEndX, 4) Then
          GrilleBar1Type = GrilleBarTypes.Vertical
        ElseIf Math.Round(GrilleBar1.DrawStartY, 4) = Math.Round(GrilleBar1.DrawEndY, 4) Then
          GrilleBar1Type = GrilleBarTypes.Horizontal
        Else
          GrilleBar1Type = GrilleBarTypes.Diagonal
        End If
      End If
    Else
      GrilleBar1Type = GrilleBar1.GrilleBarType
    End If

    ' A diagonal whose rounded start and end X match is treated as vertical here.
    If GrilleBar1Type = GrilleBarTypes.Vertical _
    Or (Math.Round(GrilleBar1.DrawStartX, 4) = Math.Round(GrilleBar1.DrawEndX, 4) _
    And GrilleBar1Type = GrilleBarTypes.Diagonal) Then
      'handles a vertical bar
      TempConnection(0) = GrilleBar1.DrawStartX
      If GrilleBar2.GrilleBarType = GrilleBarTypes.Horizontal Then
        ' The vertical X must lie within GrilleT of the horizontal's span. Example: vertical X=10
        ' from Y 0 to 20, horizontal at Y=5 from X 0 to 30, GrilleT=1, StemT=0.5. The first test
        ' passes because 0 < 4.75 and 20 > 5.25, giving {10, 4.75}.
        If GrilleBar1.DrawStartX + GrilleT > GrilleBar2.DrawStartX And GrilleBar1.DrawStartX - GrilleT < GrilleBar2.DrawEndX Then
          If GrilleBar1.DrawStartY < GrilleBar2.DrawStartY - GrilleT / 4 And GrilleBar1.DrawEndY > GrilleBar2.DrawStartY + GrilleT / 4 Then
            ' If the vertical runs past the horizontal on both sides, the point moves half a stem
            ' back along Y. If it only sits near it, the point moves half a stem forward.
            TempConnection(1) = GrilleBar2.DrawStartY - (StemT / 2)
          ElseIf GrilleBar1.DrawStartY > GrilleBar2.DrawStartY - GrilleT And GrilleBar1.DrawEndY < GrilleBar2.DrawStartY + GrilleT Then
            TempConnection(1) = GrilleBar2.DrawStartY + (StemT / 2)
          End If
        End If
      ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Diagonal Then
      ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Ellipse Then
        If GrilleBar1.DrawStartX > GrilleBar2.CenterX - GrilleBar2.Radius And GrilleBar1.DrawStartX < GrilleBar2.CenterX + GrilleBar2.Radius Then
          ' R3 is the half chord sqrt(r² − dx²), and only the intersection above the centre (+R3)
          ' is used. Example: centre (0,0), r=5, bar X=3 gives R3=4, so Y=4.
          Dim R3 As Double = Math.Sqrt(((GrilleBar2.Radius ^ 2) - ((GrilleBar2.CenterX - GrilleBar1.DrawStartX) ^ 2)))
          Dim StarY As Double = GrilleBar2.CenterY + R3
          If GrilleBar1.DrawStartY < StarY And GrilleBar1.DrawEndY > StarY Then
            TempConnection(0) = GrilleBar1.DrawStartX
            TempConnection(1) = StarY
          End If
        End If
      End If
    ElseIf GrilleBar1Type = GrilleBarTypes.Horizontal _
    Or (Math.Round(GrilleBar1.DrawStartY, 4) = Math.Round(GrilleBar1.DrawEndY, 4) _
    And GrilleBar1Type = GrilleBarTypes.Diagonal) Then
      'handles a horizontal bar
      TempConnection(1) = GrilleBar1.DrawStartY
      If Not GrilleBar2 Is Nothing Then
        If GrilleBar2.GrilleBarType = GrilleBarTypes.Vertical Then
          If GrilleBar1.DrawStartY + GrilleT > GrilleBar2.DrawStartY And GrilleBar1.DrawStartY - GrilleT < GrilleBar2.DrawEndY Then
            If GrilleBar1.DrawStartX < GrilleBar2.DrawStartX - GrilleT And GrilleBar1.DrawEndX > GrilleBar2.DrawStartX + GrilleT Then
              TempConnection(0) = GrilleBar2.DrawStartX - (StemT / 2)
            ElseIf GrilleBar1.DrawStartX > GrilleBar2.DrawStartX - GrilleT And GrilleBar1.DrawEndX < GrilleBar2.DrawStartX + GrilleT Then
              TempConnection(0) = GrilleBar2.DrawStartX + (StemT / 2)
            End If
          End If
        ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Diagonal Then
        ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Ellipse Then
          ' The horizontal Y must lie between the ellipse bar's start Y and the bottom of its
          ' circle (CenterY + Radius).
          Dim YS As Single = GrilleBar2.DrawStartY
          Dim YE As Single = GrilleBar2.CenterY + GrilleBar2.Radius
          If GrilleBar1.DrawStartY > YS And GrilleBar1.DrawStartY < YE Then
            TempConnection(1) = GrilleBar1.DrawStartY
            ' Takes the left-hand intersection, CenterX − sqrt(r² − dy²). Example: centre (0,0),
            ' r=5, Y=4 gives X=−3.
            TempConnection(0) = GrilleBar2.CenterX - Math.Sqrt((GrilleBar2.Radius ^ 2) - ((TempConnection(1) - GrilleBar2.CenterY) ^ 2))
          End If
        End If
      End If
    ElseIf GrilleBar1Type = GrilleBarTypes.Diagonal Then
      'handles a diagonal bar
      Theta = Math.Atan(Math.Abs((GrilleBar1.DrawStartY - GrilleBar1.DrawEndY) / (GrilleBar1.DrawStartX - GrilleBar1.DrawEndX)))
      If GrilleBar2.GrilleBarType = GrilleBarTypes.Vertical _
      Or GrilleBar2.GrilleBarType = GrilleBarTypes.Horizontal _
      Or GrilleBar2.GrilleBarType = GrilleBarTypes.Diagonal Then
        Dim Slope1 As Double
        ' Lines whose X run is under this tolerance get the sentinel slope −99 and are handled as
        ' vertical, which avoids dividing by a near-zero run.
        If Math.Abs(GrilleBar1.DrawStartX - GrilleBar1.DrawEndX) < 0.05625 Then
          Slope1 = -99
        Else
          Slope1 = (GrilleBar1.DrawStartY - GrilleBar1.DrawEndY) / (GrilleBar1.DrawStartX - GrilleBar1.DrawEndX)
        End If
        Dim Slope2 As Double
        If Math.Abs(GrilleBar2.DrawStartX - GrilleBar2.DrawEndX) < 0.05625 _
        Then
          Slope2 = -99
        Else
          Slope2 = (GrilleBar2.DrawStartY - GrilleBar2.DrawEndY) / (GrilleBar2.DrawStartX - GrilleBar2.DrawEndX)
        End If
        ' Slopes closer than the tolerance are treated as parallel, and the result stays {-1,-1}.
        If Math.Abs(Slope1 - Slope2) >= 0.05625 Then
          If Slope1 = -99 Or Slope2 = -99 Then
            '***Special case***
            If Slope1 = -99 Then
              TempConnection(0) = GrilleBar1.DrawStartX
              ' One bar is vertical, so X is that bar's X and Y comes from the other bar's line, y
              ' = b + m·x.
              Dim b As Double = GrilleBar2.DrawStartY - (Slope2 * GrilleBar2.DrawStartX)
              TempConnection(1) = b + (Slope2 * TempConnection(0))
            ElseIf Slope2 = -99 Then
              TempConnection(0) = GrilleBar2.DrawStartX
              Dim b As Double = GrilleBar1.DrawStartY - (Slope1 * GrilleBar1.DrawStartX)
              TempConnection(1) = b + (Slope1 * TempConnection(0))
              ' Reject the point when it lies past the vertical bar's end Y.
              If GrilleBar2.DrawEndY < TempConnection(1) Then
                TempConnection(1) = -1
              End If
            End If
          Else
            Dim b1 As Double = GrilleBar1.DrawStartY - (Slope1 * GrilleBar1.DrawStartX)
            Dim b2 As Double = GrilleBar2.DrawStartY - (Slope2 * GrilleBar2.DrawStartX)
            Dim TempPoint As New Point
            ' Intersection of y = m1·x + b1 and y = m2·x + b2. Example: m1=1, b1=0, m2=−1, b2=10
            ' gives X = (0−10)/(−2) = 5 and Y = (0·−1 − 1·10)/(−2) = 5.
            TempPoint.X = (b1 - b2) / (Slope2 - Slope1)
            TempPoint.Y = ((b1 * Slope2) - (Slope1 * b2)) / (Slope2 - Slope1)
            TempConnection(0) = TempPoint.X
            TempConnection(1) = TempPoint.Y
          End If
          'verifies that the calced starting point was actually on the original GrilleBars
          If TempConnection(0) > 0 And TempConnection(1) > 0 Then
            'makes sure that the point is on both bars
            Dim PointOnBars As Boolean = True
            Dim L1 As Double = CalcLength(GrilleBar1.DrawStartX, GrilleBar1.DrawStartY, TempConnection(0), TempConnection(1))
            ' The infinite lines always cross somewhere, so the point is kept only if IsPointOnBar
            ' accepts it for both bars. Points with a non-positive coordinate skip this check.
            If IsPointOnBar(TempConnection(0), TempConnection(1), GrilleBar1, -1) _
            And IsPointOnBar(TempConnection(0), TempConnection(1), GrilleBar2, -1) _
            Then
              'no problems
            Else
              'points are both not on the respective GrilleBars
              TempConnection(0) = -1
              TempConnection(1) = -1
            End If
          End If
        End If
      ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Ellipse Then
        ' L1 and L2 are the distances from the circle centre to the diagonal's start and end. A
        ' crossing is computed only when the start is inside the circle and the end is outside it.
        Dim L1 As Double = Math.Sqrt((((GrilleBar2.CenterX - GrilleBar1.DrawStartX) ^ 2) + (GrilleBar2.CenterY - GrilleBar1.DrawStartY) ^ 2))
        Dim L2 As Double = Math.Sqrt((((GrilleBar2.CenterX - GrilleBar1.DrawEndX) ^ 2) + ((GrilleBar2.CenterY - GrilleBar1.DrawEndY) ^ 2)))
        If L1 < GrilleBar2.Radius And L2 > GrilleBar2.Radius Then
          ' TempDiff is the vertical gap between the diagonal, extended to the centre's X, and the
          ' centre. Multiplying by cos(Theta) gives the perpendicular distance from the centre to
          ' the line. L2 then combines the half chord sqrt(r² − d²) with the run along the line,
          ' taking its sign from that distance.
          Dim TempDiff As Double = (Math.Abs(GrilleBar2.CenterX - GrilleBar1.DrawStartX) * Math.Tan(Theta)) - (GrilleBar1.DrawStartY - GrilleBar2.CenterY)
          L1 = TempDiff * Math.Cos(Theta)
          If L1 > 0 Then
            L2 = Math.Sqrt((GrilleBar2.Radius ^ 2) - (L1 ^ 2)) + Math.Sqrt((TempDiff ^ 2) - (L1 ^ 2))
          Else
            L2 = Math.Sqrt((GrilleBar2.Radius ^ 2) - (L1 ^ 2)) - Math.Sqrt((TempDiff ^ 2) - (L1 ^ 2))
          End If
          ' Which side of the centre the point falls on is decided by whether the diagonal's
          ' midpoint X is left or right of the centre.
          If GrilleBar1.DrawStartX + ((GrilleBar1.DrawEndX - GrilleBar1.DrawStartX) / 2) < GrilleBar2.CenterX Then
            TempConnection(0) = GrilleBar2.CenterX - (L2 * Math.Cos(Theta))
          Else
            TempConnection(0) = GrilleBar2.CenterX + (L2 * Math.Cos(Theta))
          End If
          TempConnection(1) = GrilleBar2.CenterY - TempDiff + (L2 * Math.Sin(Theta))
        ElseIf L1 > GrilleBar2.Radius And L2 > GrilleBar2.Radius Then
        End If
      End If
    ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Vertical _
    Or Math.Round(GrilleBar2.DrawStartX, 4) = Math.Round(GrilleBar2.DrawEndX, 4) Then
      'handles arc or circle to vertical connection ******
      If GrilleBar2.DrawStartX > GrilleBar1.CenterX - GrilleBar1.Radius And _
      GrilleBar2.DrawStartX < GrilleBar1.CenterX + GrilleBar1.Radius Then
        ' Uses the radius grown by half of RStemT and the bar X shifted by half of RStemT, and
        ' takes the intersection above the centre.
        Dim TempY As Double = GrilleBar1.CenterY + Math.Sqrt(((GrilleBar1.Radius + RStemT / 2) ^ 2) - ((GrilleBar1.CenterX - (GrilleBar2.DrawStartX + RStemT / 2)) ^ 2))
        If GrilleBar2.DrawStartY > GrilleBar2.DrawEndY Then
        End If
        ' The Y order of the vertical bar decides which side of it the stem offset goes, in the
        ' same way as the horizontal case above.
        If GrilleBar2.DrawStartY - GrilleT < TempY And GrilleBar2.DrawEndY + GrilleT > TempY Then
          TempConnection(0) = GrilleBar2.DrawStartX + (StemT / 2)
          TempConnection(1) = TempY
        ElseIf (GrilleBar2.DrawStartY + GrilleT > TempY And GrilleBar2.DrawEndY - GrilleT < TempY) Then
          TempConnection(0) = GrilleBar2.DrawStartX - (StemT / 2)
          TempConnection(1) = TempY
        End If
      End If
    ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Horizontal _
    Or AreSinglesEqual(GrilleBar2.DrawStartY, GrilleBar2.DrawEndY, 0.001) Then
      ' Mirrors the horizontal-to-ellipse case: the horizontal Y must lie between the arc's start
      ' Y and CenterY + Radius, and the left intersection is returned.
      Dim YS As Single = GrilleBar1.DrawStartY
      Dim YE As Single = GrilleBar1.CenterY + GrilleBar1.Radius
      If GrilleBar2.DrawStartY > YS And GrilleBar2.DrawStartY < YE Then
        TempConnection(1) = GrilleBar2.DrawStartY
        TempConnection(0) = GrilleBar1.CenterX - Math.Sqrt(GrilleBar1.Radius ^ 2 - (TempConnection(1) - GrilleBar1.CenterY) ^ 2)
      End If
    ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.Horizontal _
    Or AreSinglesEqual(GrilleBar2.DrawStartY, GrilleBar2.DrawEndY, 0.001) _
    Or GrilleBar2.GrilleBarType = GrilleBarTypes.Diagonal Then
      Dim L1 As Double = Math.Sqrt(((GrilleBar1.CenterX - GrilleBar2.DrawStartX) ^ 2 + (GrilleBar1.CenterY - GrilleBar2.DrawStartY) ^ 2))
      Dim L2 As Double = Math.Sqrt(((GrilleBar1.CenterX - GrilleBar2.DrawEndX) ^ 2 + (GrilleBar1.CenterY - GrilleBar2.DrawEndY) ^ 2))
      Theta = Math.Atan(Math.Abs((GrilleBar2.DrawStartY - GrilleBar2.DrawEndY) / (GrilleBar2.DrawStartX - GrilleBar2.DrawEndX)))
      ' The diagonal must start inside the circle, widened by three quarters of GrilleT, and end
      ' outside the plain radius.
      If L1 <= GrilleBar1.Radius + (3 * GrilleT / 4) And L2 > GrilleBar1.Radius Then
        'handling horizontal or vertical to ellipse connection
        Dim TempX1, TempX2 As Double
        ' Moves the diagonal's endpoints sideways by half of StemT, perpendicular to the line
        ' (sin(Theta) in X, cos(Theta) in Y). The side depends on the direction the bar is drawn.
        ' The geometry below then uses this offset line.
        If GrilleBar2.DrawStartY < GrilleBar2.DrawEndY Then
          TempX1 = GrilleBar2.DrawStartX + ((StemT / 2) * Math.Sin(Theta))
          TempX2 = GrilleBar2.DrawEndX + ((StemT / 2) * Math.Sin(Theta))
        Else
          TempX1 = GrilleBar2.DrawStartX - ((StemT / 2) * Math.Sin(Theta))
          TempX2 = GrilleBar2.DrawEndX - ((StemT / 2) * Math.Sin(Theta))
        End If
        Dim TempY1, TempY2 As Double
        If GrilleBar2.DrawStartX > GrilleBar2.DrawEndX Then
          TempY1 = GrilleBar2.DrawStartY + ((StemT / 2) * Math.Cos(Theta))
          TempY2 = GrilleBar2.DrawEndY + ((StemT / 2) * Math.Cos(Theta))
        Else
          TempY1 = GrilleBar2.DrawStartY - ((StemT / 2) * Math.Cos(Theta))
          TempY2 = GrilleBar2.DrawEndY - ((StemT / 2) * Math.Cos(Theta))
        End If
        Dim TempDiff As Double = (Math.Abs(GrilleBar1.CenterX - TempX1) * Math.Tan(Theta)) - Math.Abs(TempY1 - GrilleBar1.CenterY)
        L1 = Math.Abs(TempDiff) * Math.Cos(Theta)
        If TempDiff > 0 Then
          ' Same perpendicular-distance and half-chord construction as the diagonal-to-ellipse
          ' case, but on a circle enlarged by RStemT/2.
          L2 = Math.Sqrt(((GrilleBar1.Radius + (RStemT / 2)) ^ 2) - (L1 ^ 2)) + Math.Sqrt((TempDiff) ^ 2 - (L1 ^ 2))
        Else
          L2 = Math.Sqrt(((GrilleBar1.Radius + (RStemT / 2)) ^ 2) - (L1 ^ 2)) - ((L1 * Math.Sin(Theta)) / Math.Cos(Theta))
        End If
        If GrilleBar2.DrawStartX < GrilleBar1.CenterX Then
          TempConnection(0) = GrilleBar1.CenterX - (L2 * Math.Cos(Theta))
        Else
          TempConnection(0) = GrilleBar1.CenterX + (L2 * Math.Cos(Theta))
        End If
        ' Chooses the upper or lower crossing from where the diagonal starts relative to the
        ' centre. If the start Y rounds to the centre's Y, the bar's X direction decides instead.
        If GrilleBar2.DrawStartY > GrilleBar1.CenterY Or _
        Math.Round(GrilleBar2.DrawStartY) = Math.Round(GrilleBar1.CenterY) And GrilleBar2.DrawStartX > GrilleBar2.DrawEndX Then
          TempConnection(1) = GrilleBar1.CenterY - TempDiff + (L2 * Math.Sin(Theta))
        Else
          TempConnection(1) = GrilleBar1.CenterY + TempDiff - (L2 * Math.Sin(Theta))
        End If
      End If
    Else
      'GrilleBar1 must be an arc
      Dim oRadiusSeg As ISegment
      ' Looks for the radius segment whose centre matches the bar's centre within the tolerance
      ' and whose radius, plus the tolerance, exceeds the bar's radius. Exit For keeps the match.
      ' Otherwise the reset at the end of each pass leaves the variable Nothing when no segment
      ' qualifies.
      For Each oRadiusSeg In GrilleBar1.GrilleBarSegments
        If oRadiusSeg.SegmentType = SegmentTypes.Radius Then
          oRadiusSegment = CType(CType(oRadiusSeg, RadiusSegment).CloneMe, RadiusSegment)
          If Math.Abs(oRadiusSegment.CenterX - GrilleBar1.CenterX) < 0.015625F And _
          Math.Abs(oRadiusSegment.CenterY - GrilleBar1.CenterY) < 0.015625F Then
            If oRadiusSegment.Radius + 0.015625F > GrilleBar1.Radius Then Exit For
          End If
        End If
        oRadiusSegment = Nothing
      Next
      For Each oRadiusSeg In GrilleBar2.GrilleBarSegments
        If oRadiusSeg.SegmentType = SegmentTypes.Radius Then

          oRadius2 = CType(CType(oRadiusSeg, RadiusSegment).CloneMe, RadiusSegment)
          If Math.Abs(oRadius2.CenterX - GrilleBar2.CenterX) < 0.015625F And _
          Math.Abs(oRadius2.CenterY - GrilleBar2.CenterY) < 0.015625F Then

            If oRadius2.Radius + 0.015625F > GrilleBar2.Radius Then Exit For
          End If
        End If
        oRadius2 = Nothing
      Next
      ' Arc-to-arc needs a matching radius segment on both bars. Without one the result stays
      ' {-1,-1}.
      If Not oRadiusSegment Is Nothing AndAlso Not oRadius2 Is Nothing Then
        Dim TempConnect2(1) As Single
        Dim Count As Integer
        oRadiusSegment.Radius = oRadiusSegment.Radius
        Dim Connect1, Connect2 As Point
        ' Two passes with the second arc's radius adjusted. The first pass shrinks it by half of
        ' GrilleT and grows it by half of RStemT. The second pass shrinks it by a further RStemT.
        ' The candidates from the two passes are compared below.
        For Count = 0 To 1
          If Count = 0 Then
            oRadius2.Radius = oRadius2.Radius - GrilleT / 2 + RStemT / 2
          Else
            oRadius2.Radius = oRadius2.Radius - RStemT
          End If
          GetAllRadiusRadiusConnectionPoints(oRadiusSegment, oRadius2, Connect1, Connect2)
          ' Of the two circle-circle intersections, the first one lying on the first arc is kept.
          ' If neither lies on it, there is no candidate this pass.
          If Not Connect1 Is Nothing AndAlso IsPointOnArc(oRadiusSegment, Connect1) Then

          ElseIf Not Connect2 Is Nothing AndAlso IsPointOnArc(oRadiusSegment, Connect2) Then
            Connect1 = Connect2
          Else
            Connect1 = Nothing
          End If
          TempConnect2(0) = -1
          TempConnect2(1) = -1
          ' A candidate with a zero X or Y is treated as no point.
          If Not Connect1 Is Nothing AndAlso Not Connect1.X = 0 AndAlso Not Connect1.Y = 0 Then
            Dim ConnectBearing As Double = GetAngle(oRadiusSegment.CenterX, oRadiusSegment.CenterY, Connect1.X, Connect1.Y)
            Dim MaxBearing, MinBearing, TempBearing As Single
            ' EndAngle is added to StartAngle as a signed sweep, so a negative sweep swaps which
            ' end is the minimum.
            If oRadiusSegment.EndAngle > 0 Then
              MinBearing = oRadiusSegment.StartAngle
              MaxBearing = oRadiusSegment.StartAngle + oRadiusSegment.EndAngle
            Else
              MinBearing = oRadiusSegment.StartAngle + oRadiusSegment.EndAngle
              MaxBearing = oRadiusSegment.StartAngle
            End If
            Dim I As Integer
            ' The bearing is tried as is, plus 2π and minus 2π, so an arc range that crosses 0
            ' still matches. Example: a range of −0.5 to 0.5 accepts a bearing of 6.0 through 6.0
            ' − 2π ≈ −0.28.
            For I = 0 To 2
              If I = 0 Then
                TempBearing = ConnectBearing
              End If
              If I = 1 Then
                TempBearing = ConnectBearing + (Math.PI * 2)
              End If
              If I = 2 Then
                TempBearing = ConnectBearing - (Math.PI * 2)
              End If
              If TempBearing >= MinBearing And TempBearing <= MaxBearing Then
                TempConnect2(0) = Connect1.X
                TempConnect2(1) = Connect1.Y
              End If
            Next
          End If
          ' The first valid candidate is taken as is. When both passes give a point, the one
          ' nearer the arc's start point (centre + radius at StartAngle) wins.
          If TempConnection(0) = -1 Or TempConnection(1) = -1 Then
            TempConnection(0) = TempConnect2(0)
            TempConnection(1) = TempConnect2(1)
          Else
            If TempConnect2(0) = -1 Or TempConnect2(1) = -1 Then
            Else
              Dim Path2X As Single = oRadiusSegment.CenterX + (oRadiusSegment.Radius * Math.Cos(oRadiusSegment.StartAngle))
              Dim Path2Y As Single = oRadiusSegment.CenterY + (oRadiusSegment.Radius * Math.Sin(oRadiusSegment.StartAngle))
              If CalcLength(TempConnection(0), TempConnection(1), Path2X, Path2Y) > _
              CalcLength(TempConnect2(0), TempConnect2(1), Path2X, Path2Y) Then
                TempConnection(0) = TempConnect2(0)
                TempConnection(1) = TempConnect2(1)
              End If
            End If
          End If
        Next
      End If
    End If

    Dim TempLength(1) As Double
    ' The distances from the result to GrilleBar1's two endpoints are measured.
    TempLength(0) = Math.Sqrt(((GrilleBar1.DrawStartX - TempConnection(0)) ^ 2) + ((GrilleBar1.DrawStartY - TempConnection(1)) ^ 2))
    TempLength(1) = Math.Sqrt(((GrilleBar1.DrawEndX - TempConnection(0)) ^ 2) + ((GrilleBar1.DrawEndY - TempConnection(1)) ^ 2))
    ' A point within GrilleT/4 of either end of GrilleBar1 is a bar ending at the joint, not
    ' crossing it, so it is rejected.
    If TempLength(0) < GrilleT / 4 Or TempLength(1) < GrilleT / 4 Then
      TempConnection(0) = -1
      TempConnection(1) = -1
    End If

    Return TempConnection
  End Function

  ''' <summary>
  ''' Returns the {start, end} cut angles in radians for a bar. Both are 0 when GetParallelLines
  ''' doesn't give exactly two segments of the same kind. BarT is the bar thickness, and a positive
  ''' value returned through TempNum replaces it.
  ''' </summary>
  Public Function GetCutAngle(ByVal oGB As WeltaRia.GrilleBar, ByVal BarT As Single) As Single()
    Dim oCutAngles(1) As Single
    Dim TempNum As Single
    Dim TempLength As Double
    Dim I As Integer
    Dim oLineSegmentArray(1) As LineSegment
    Dim oRadiusSegArray(1) As RadiusSegment
    Dim oLines As SegmentList = GetParallelLines(oGB, TempNum)
    If TempNum > 0 Then
      BarT = TempNum
    End If
    If oLines.Count = 2 Then
      If oLines(0).SegmentType = SegmentTypes.Radius And oLines(1).SegmentType = SegmentTypes.Radius Then
        oRadiusSegArray(0) = CType(oLines(0), RadiusSegment)
        oRadiusSegArray(1) = CType(oLines(1), RadiusSegment)
        Dim TempSeg As RadiusSegment
        ' Puts the larger-radius segment at index 0, so the sine rule below always uses the
        ' smaller radius as the opposite side.
        If oRadiusSegArray(0).Radius < oRadiusSegArray(1).Radius Then
          TempSeg = oRadiusSegArray(0)
          oRadiusSegArray(0) = oRadiusSegArray(1)
          oRadiusSegArray(1) = TempSeg
        End If
        Dim Angle As Double = oRadiusSegArray(1).StartAngle - oRadiusSegArray(0).StartAngle
        ' Law of cosines gives the distance between the two arcs' start points, TempLength =
        ' sqrt(r0² + r1² − 2·r0·r1·cos(Angle)). The law of sines then gives the angle opposite r1.
        TempLength = Math.Sqrt(((oRadiusSegArray(0).Radius ^ 2) + (oRadiusSegArray(1).Radius ^ 2)) - ((2 * (oRadiusSegArray(0).Radius * oRadiusSegArray(1).Radius)) * Math.Cos(Angle)))
        oCutAngles(0) = Math.Asin((oRadiusSegArray(1).Radius * Math.Sin(Angle)) / TempLength)
        ' The same construction at the end of each arc, where the end angle is StartAngle plus the
        ' signed EndAngle.
        Angle = (oRadiusSegArray(1).StartAngle + oRadiusSegArray(1).EndAngle) - (oRadiusSegArray(0).StartAngle + oRadiusSegArray(0).EndAngle)
        TempLength = Math.Sqrt(((oRadiusSegArray(0).Radius ^ 2) + (oRadiusSegArray(1).Radius ^ 2)) - ((2 * (oRadiusSegArray(0).Radius * oRadiusSegArray(1).Radius)) * Math.Cos(Angle)))
        oCutAngles(1) = Math.Asin((oRadiusSegArray(1).Radius * Math.Sin(Angle)) / TempLength)
      ElseIf oLines(0).SegmentType = SegmentTypes.Line And oLines(1).SegmentType = SegmentTypes.Line Then
        oLineSegmentArray(0) = CType(oLines(0), LineSegment)
        oLineSegmentArray(1) = CType(oLines(1), LineSegment)
        ' The gap between the two lines' start points is compared with the thickness. Example:
        ' BarT=1 and a gap of 2 give Acos(0.5) = π/3, or 60°. A gap smaller than BarT would be
        ' outside the range of Acos, so it counts as a square cut of 0.
        TempLength = Math.Sqrt(((oLineSegmentArray(1).StartX - oLineSegmentArray(0).StartX) ^ 2) + ((oLineSegmentArray(1).StartY - oLineSegmentArray(0).StartY) ^ 2))
        If TempLength < BarT Then
          oCutAngles(0) = 0
        Else
          oCutAngles(0) = Math.Acos(BarT / TempLength)
        End If
        TempLength = Math.Sqrt(((oLineSegmentArray(1).EndX - oLineSegmentArray(0).EndX) ^ 2) + ((oLineSegmentArray(1).EndY - oLineSegmentArray(0).EndY) ^ 2))
        If TempLength < BarT Then
          oCutAngles(1) = 0
        Else
          oCutAngles(1) = Math.Acos(BarT / TempLength)
        End If
      End If
    End If
    For I = 0 To 1
      ' Angles under one degree are snapped to 0, so that near-square ends count as square cuts.
      If Math.Abs(oCutAngles(I)) < 1 * Math.PI / 180 Then
        oCutAngles(I) = 0
      End If
    Next
    Return oCutAngles
  End Function
  ''' <summary>
  ''' Bearing of a line segment from its start point to its end point.
  ''' </summary>
  Private Function GetAngle(ByVal oLine As WeltaRia.LineSegment) As Double
    Dim TempAngle As Double = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
    Return TempAngle
  End Function
  ''' <summary>
  ''' Bearing of a grille bar from its draw start to its draw end.
  ''' </summary>
  Private Function GetAngle(ByVal oGB As WeltaRia.GrilleBar) As Double
    Dim TempAngle As Double = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
    Return TempAngle
  End Function

  Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, _
                            ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
    '  ***  this function calculates angle (absolute value) made with ray from
    '  start point and the xaxis

    Dim Result As Double
    ' Equal X after rounding to 8 decimals is vertical, which avoids a division by zero in the
    ' slope. It gives π/2 when Y increases and 3π/2 otherwise.
    If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
      If TempStartY < TempEndY Then
        Result = (Math.PI / 2)
      Else
        Result = (Math.PI * 3) / 2
      End If
    Else
      ' The reference angle from the absolute slope is mapped into its quadrant by the signs of dX
      ' and dY. Example: (0,0) to (1,−1) gives Atan(1) = π/4, then 2π − π/4 = 7π/4.
      Result = Math.Atan(Math.Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
      If TempStartX < TempEndX Then
        If TempStartY < TempEndY Then
          Result = Result
        Else
          Result = (2 * Math.PI) - Result
        End If
      Else
        If TempStartY < TempEndY Then
          Result = Math.PI - Result
        Else
          Result = Math.PI + Result
        End If
      End If
    End If
    ' Keeps the result in the range [0, 2π). The quadrant mapping above already stays in range, so
    ' this loop only acts as a guard.
    Do Until Result < 2 * Math.PI
      Result = Result - (2 * Math.PI)
    Loop
    GetAngle = Result
    Exit Function
  End Function
#End Region
#Region "Private Methods"
#End Region
End Class
