' Recomputes frame and mull geometry for shaped window sets, with one routine each for the
' isosceles triangle, pentagon, quarter ellipse, quarter eyebrow and quarter round shapes. Each
' routine reads the set's overall dimensions and derives a shared slope, arc centre or radius from
' them. It then writes per-window values such as Frame Height, Frame Short Side, Frame Head
' Length, radii and angles through the Dimensions lookup. A second pass builds a Mull.PointTop,
' Mull.Slope or Mull.Radius for each mull, sets the mull's Height and hands the shape to SetShape.
' Window and mull StartX, Width and Facing must already be laid out before a routine runs, because
' every height is measured from them; several routines zero the mull heights when the set has no
' usable size.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports System.Object
Imports System.Collections.ArrayList
Imports System.Collections.Stack




Partial Public Class Library
    Inherits VSALibrary

#Region "   Fill Window Shape   "


#Region "   Pattern Book   "

    ''' <summary>
    ''' One slope, falshape, gives the rise per unit of run from either base corner to the apex, so
    ''' every height is a horizontal distance times falshape. Windows are sized first and mulls
    ''' second. When the width or height is zero or less, windows are left alone and only the mull
    ''' heights are reset.
    ''' </summary>
    Public Sub FillIsoscelesTriangle(ByVal windowset As AWindowset)
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
            Dim w As Window, cnt As Integer, m As Mull, slope As Mull.Slope
            Dim falshape As Single, peaktop As Mull.PointTop

            ' Rise over half the width. Example: a set 60 wide and 30 tall gives 30 / 30 = 1, so
            ' the pitch angle below is Atan(1), about 0.785 radians.
            falshape = windowset.Dimensions("Overall Frame Height").Value / (windowset.Dimensions("Overall Frame Width").Value / 2)

            For Each w In windowset.Windows
                w.Dimensions("Frame Pitch Angle").Value = Math.Atan(falshape)

                Select Case w.WindowType
                    Case WindowTypes.VAULT_TRIANGLE, WindowTypes.TRIANGLE
                        w.Dimensions("Frame Height").Value = windowset.Height
                        ' Slant length of the window's sloping head over half its width. With
                        ' width 60 and slope 1 this is Sqrt(30^2 + 30^2), about 42.43.
                        w.Dimensions("Frame Head Length").Value = Math.Sqrt((falshape * (w.Width / 2)) ^ 2 + (w.Width / 2) ^ 2)
                        If w.WindowType = WindowTypes.TRIANGLE Then
                            ' The triangle's corners sit half a window width below the apex, so
                            ' the short side is the set height less that drop.
                            w.Dimensions("Frame Short Side").Value = windowset.Height - w.Width / 2 * falshape
                        End If

                    Case Else
                        If Not w.Dimensions("Frame Short Side") Is Nothing Then
                            If w.Facing = FacingTypes.LEFT Then
                                ' A left-facing window climbs from the set's left edge, so its
                                ' short side is its distance from that edge times the slope. The
                                ' other branch measures from the window's right edge to the set's
                                ' right edge.
                                w.Dimensions("Frame Short Side").Value = (w.StartX - windowset.StartX) * falshape
                            Else
                                w.Dimensions("Frame Short Side").Value = (windowset.StartX + windowset.Width - w.StartX - w.Width) * falshape
                            End If
                            ' The tall side is one window width further up the slope.
                            w.Dimensions("Frame Height").Value = w.Dimensions("Frame Short Side").Value + w.Width * falshape

                        Else
                            ' Without a Frame Short Side dimension the window starts at zero
                            ' height, so its height is just the rise across its own width.
                            w.Dimensions("Frame Height").Value = w.Width * falshape
                        End If

                        ' The set's slant length per unit of horizontal run, scaled by the window
                        ' width.
                        w.Dimensions("Frame Head Length").Value = w.Width * Math.Sqrt((windowset.Width / 2) ^ 2 + (windowset.Height) ^ 2) / (windowset.Width / 2)

                End Select

            Next

            For cnt = 0 To windowset.mulls.Count - 1
                m = windowset.mulls.Item(cnt)
                ' Floating division picks the centre mull. With 3 mulls, (3 - 1) / 2 = 1, so index
                ' 1 gets the peaked top. With an even count the result is fractional, no index
                ' matches, and every mull gets a slope.
                If cnt = (windowset.mulls.Count - 1) / 2 Then
                    peaktop = New Mull.PointTop
                    peaktop.Width = m.Width
                    ' The peak rises half a mull width above the points where the mull's edges
                    ' meet the slopes. LeftHeight and RightHeight are absolute (offset by StartY),
                    ' while m.Height stays relative to the set's base.
                    peaktop.PeakHeight = m.Width / 2 * falshape
                    peaktop.LeftHeight = windowset.Height - m.Width / 2 * falshape + windowset.StartY
                    peaktop.RightHeight = peaktop.LeftHeight
                    m.Height = peaktop.LeftHeight - windowset.StartY
                    m.SetShape(peaktop)
                Else
                    slope = New Mull.Slope
                    ' Mulls before the centre index face LEFT and climb toward the apex; those
                    ' after it face RIGHT and descend.
                    If cnt < (windowset.mulls.Count - 1) / 2 Then slope.Facing = FacingTypes.LEFT Else slope.Facing = FacingTypes.RIGHT
                    If slope.Facing = FacingTypes.LEFT Then
                        ' For a left mull the short side is at its left edge. For a right mull the
                        ' tall side is at its left edge, and the short side lies one mull width
                        ' further down.
                        slope.ShortSide = (m.StartX - windowset.StartX) * falshape
                        slope.TallSide = slope.ShortSide + m.Width * falshape
                    Else
                        slope.TallSide = (windowset.StartX + windowset.Width - m.StartX) * falshape
                        slope.ShortSide = slope.TallSide - m.Width * falshape
                    End If

                    ' The mull's height is its taller side, so its shape reaches from the base to
                    ' its highest point.
                    m.Height = slope.TallSide
                    m.SetShape(slope)
                End If
            Next

        Else
            ' Without a usable size the mulls keep their shapes but get zero height.
            For Each m As Mull In windowset.mulls
                m.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the same scheme as the triangle, but the slopes start from Overall Frame Short Side
    ''' instead of the base, so the rise is the height minus the short side. If any of the three
    ''' dimensions is missing, the routine returns without touching windows or mulls. Mull heights
    ''' are zeroed only when all three exist but one of them is not positive.
    ''' </summary>
    Public Sub FillPentagon(ByVal windowset As AWindowset)
        If Not IsNothing(windowset) Then
            If Not IsNothing(windowset.Dimensions) Then
                If Not IsNothing(windowset.Dimensions("Overall Frame Width")) And Not IsNothing(windowset.Dimensions("Overall Frame Height")) _
                                        And Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then

                    If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                        Dim w As Window, cnt As Integer, m As Mull, slope As Mull.Slope
                        Dim falshape As Single, peaktop As Mull.PointTop

                        ' Example: width 60, height 40 and short side 10 give (40 - 10) / 30 = 1.
                        falshape = (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) _
                            / (windowset.Dimensions("Overall Frame Width").Value / 2)

                        For Each w In windowset.Windows
                            w.Dimensions("Frame Pitch Angle").Value = Math.Atan(falshape)

                            Select Case w.WindowType
                                Case WindowTypes.HALF_PENTAGON_RIGHT_SIDE
                                    ' The right-side half window reaches the full set height at
                                    ' the peak. Its head length is its half width's share of the
                                    ' set's half width, times the roof slant. With the numbers
                                    ' above and a 60-wide window, the share is 1 and the head
                                    ' length is Sqrt(30^2 + 30^2), about 42.43.
                                    w.Dimensions("Frame Height").Value = windowset.Height
                                    w.Dimensions("Frame Short Side").Value = windowset.Height - w.Width / 2 * falshape
                                    w.Dimensions("Frame Head Length").Value = w.Width / 2 / (windowset.Width / 2) _
                                                    * Math.Sqrt((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2 + (windowset.Width / 2) ^ 2)

                                Case WindowTypes.HALF_PENTAGON_LEFT_SIDE
                                    ' A left-side half window lies on one slope. Its height at the
                                    ' edge nearer the centre line is the set height minus that
                                    ' edge's distance from the centre line times the slope. For a
                                    ' LEFT-facing window the nearer edge is its right edge; for
                                    ' any other facing it is its left edge.
                                    If w.Facing = FacingTypes.LEFT Then
                                        w.Dimensions("Frame Height").Value = windowset.Height - _
                                                            (windowset.StartX + windowset.Width / 2 - w.StartX - w.Width) * falshape
                                    Else
                                        w.Dimensions("Frame Height").Value = windowset.Height - _
                                                            (w.StartX - windowset.StartX - windowset.Width / 2) * falshape
                                    End If
                                    ' The short side is one window width further down the slope.
                                    w.Dimensions("Frame Short Side").Value = w.Dimensions("Frame Height").Value - w.Width * falshape

                                    ' The whole window width, not half of it, is taken as its
                                    ' share of the set's half width.
                                    w.Dimensions("Frame Head Length").Value = w.Width / (windowset.Width / 2) _
                                                    * Math.Sqrt((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2 + (windowset.Width / 2) ^ 2)

                            End Select

                        Next

                        For cnt = 0 To windowset.mulls.Count - 1
                            m = windowset.mulls.Item(cnt)
                            ' Each mull is placed at the right edge of the window with the same
                            ' index, so Windows needs an item at every mull index. The positions
                            ' set here must come before the height calculations below, which read
                            ' m.StartX and m.Width.
                            m.StartX = windowset.Windows.Item(cnt).StartX + windowset.Windows.Item(cnt).Width
                            m.Width = windowset.GetVerticaMullWidth(cnt)

                            ' Uses the same centre-mull rule as the triangle: only an odd mull
                            ' count yields a peaked mull.
                            If cnt = (windowset.mulls.Count - 1) / 2 Then
                                peaktop = New Mull.PointTop
                                peaktop.Width = m.Width
                                peaktop.PeakHeight = m.Width / 2 * falshape
                                peaktop.LeftHeight = windowset.Height - m.Width / 2 * falshape + windowset.StartY
                                peaktop.RightHeight = peaktop.LeftHeight
                                m.Height = peaktop.LeftHeight - windowset.StartY
                                m.SetShape(peaktop)
                            Else
                                slope = New Mull.Slope
                                If cnt < (windowset.mulls.Count - 1) / 2 Then slope.Facing = FacingTypes.LEFT Else slope.Facing = FacingTypes.RIGHT

                                If slope.Facing = FacingTypes.LEFT Then
                                    ' Heights are offset by the overall short side, where the
                                    ' walls meet the slopes. Example: with short side 10 and slope
                                    ' 1, a left mull 20 from the set edge and 4 wide gets
                                    ' ShortSide 30 and TallSide 34.
                                    slope.ShortSide = windowset.Dimensions("Overall Frame Short Side").Value + (m.StartX - windowset.StartX) * falshape
                                    slope.TallSide = slope.ShortSide + m.Width * falshape
                                Else
                                    slope.TallSide = windowset.Dimensions("Overall Frame Short Side").Value + (windowset.StartX + windowset.Width - m.StartX) * falshape
                                    slope.ShortSide = slope.TallSide - m.Width * falshape
                                End If
                                m.Height = slope.TallSide
                                m.SetShape(slope)
                            End If
                        Next

                    Else
                        For Each m As Mull In windowset.mulls
                            m.Height = 0
                        Next
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only windows of type QUARTER_ELLIPSE_WITH_WALL_SIDE change; other windows and all mulls are
    ''' left as they are. The minor radius comes from the set. The major radius and both arc angles
    ''' are derived from it, the window's size and its Frame Radius Point Offset.
    ''' </summary>
    Public Sub FillQuarterEllipse(ByVal windowset As AWindowset)
        If windowset.Width > 0 And windowset.Height > 0 Then
            Dim w As Window
            Dim lowRad As Single

            For Each w In windowset.Windows
                Select Case w.WindowType
                    Case WindowTypes.QUARTER_ELLIPSE_WITH_WALL_SIDE
                        lowRad = w.Dimensions("Frame Radius Point Offset").Value

                        w.Dimensions("Frame Height").Value = windowset.Height
                        w.Dimensions("Frame Minor Radius").Value = windowset.Dimensions("Overall Frame Minor Radius").Value
                        ' The major radius is the minor radius plus the remaining width divided by
                        ' the Sin of the major angle set below. Example: a window 50 wide and 40
                        ' high, with offset 0 and minor radius 10, gets a major angle of 2 *
                        ' Atan(30 / 40), about 1.287. Its Sin is about 0.96, so the major radius
                        ' is 10 + 40 / 0.96, about 51.67.
                        w.Dimensions("Frame Major Radius").Value = w.Dimensions("Frame Minor Radius").Value + (w.Width - w.Dimensions("Frame Minor Radius").Value) _
                                                / Math.Sin(Math.Atan((w.Height - lowRad - w.Dimensions("Frame Minor Radius").Value) _
                                                / (w.Width - w.Dimensions("Frame Minor Radius").Value)) * 2)
                        ' The value is copied back to the set, so when several windows match, the
                        ' last one in the loop decides the overall value.
                        windowset.Dimensions("Overall Frame Major Radius").Value = w.Dimensions("Frame Major Radius").Value
                        w.Dimensions("Frame Major Angle").Value = Math.Atan((w.Height - lowRad - w.Dimensions("Frame Minor Radius").Value) _
                                                / (w.Width - w.Dimensions("Frame Minor Radius").Value)) * 2
                        ' The two angles always sum to a right angle. In the example the minor
                        ' angle is about 1.571 - 1.287 = 0.284.
                        w.Dimensions("Frame Minor Angle").Value = Math.PI / 2 - w.Dimensions("Frame Major Angle").Value

                End Select
            Next

        End If

    End Sub

    ''' <summary>
    ''' Keeps the set's Overall Frame Short Side in step with the first window's before anything
    ''' else is computed, so Windows must hold at least one item.
    ''' </summary>
    Public Sub FillQuarterEllipseAboveSpringline(ByVal windowset As AWindowset)
        If windowset.Dimensions("Overall Frame Short Side").Value <> windowset.Windows.Item(0).Dimensions("Frame Short Side").Value Then
            windowset.Dimensions("Overall Frame Short Side").Value = windowset.Windows.Item(0).Dimensions("Frame Short Side").Value
        End If

        ' Unlike FillQuarterEllipse, the minor radius here is derived from the set's width and its
        ' rise above the short side.
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
            Dim w As Window
            Dim lowRad As Double, tempRad As Double

            For Each w In windowset.Windows
                Select Case w.WindowType
                    Case WindowTypes.ABOVE_SPRINGLINE_QUARTER_ELLIPSE_WITH_WALL_SIDE
                        ' Example: width 40, height 40 and short side 10 give a rise of 30 and a
                        ' diagonal of 50, so tempRad = (50 - (40 - 30)) / 2 = 20.
                        tempRad = (Math.Sqrt(windowset.Width ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) _
                                   - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2

                        ' Scaled by the diagonal over the width: 20 * 50 / 40 = 25 in the example.
                        ' This value is stored as the overall minor radius and then copied to the
                        ' window.
                        lowRad = tempRad * _
                                        Math.Sqrt(windowset.Width ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / windowset.Width

                        windowset.Dimensions("Overall Frame Minor Radius").Value = lowRad

                        w.Dimensions("Frame Height").Value = windowset.Height
                        w.Dimensions("Frame Short Side").Value = windowset.Dimensions("Overall Frame Short Side").Value
                        w.Dimensions("Frame Minor Radius").Value = windowset.Dimensions("Overall Frame Minor Radius").Value
                        ' Uses the same major-radius formula as FillQuarterEllipse, with the short
                        ' side in place of the point offset. For a single window as wide and high
                        ' as the example set, Atan(5 / 15) * 2 is about 0.644 and its Sin is 0.6.
                        ' The major radius is then 25 + 15 / 0.6 = 50, and the minor angle is
                        ' about 0.927.
                        w.Dimensions("Frame Major Radius").Value = w.Dimensions("Frame Minor Radius").Value + (w.Width - w.Dimensions("Frame Minor Radius").Value) _
                                                / Math.Sin(Math.Atan((w.Height - w.Dimensions("Frame Short Side").Value - w.Dimensions("Frame Minor Radius").Value) _
                                                / (w.Width - w.Dimensions("Frame Minor Radius").Value)) * 2)
                        ' The last matching window in the loop sets the overall major radius.
                        windowset.Dimensions("Overall Frame Major Radius").Value = w.Dimensions("Frame Major Radius").Value
                        w.Dimensions("Frame Major Angle").Value = Math.Atan((w.Height - w.Dimensions("Frame Short Side").Value - w.Dimensions("Frame Minor Radius").Value) _
                                                / (w.Width - w.Dimensions("Frame Minor Radius").Value)) * 2
                        w.Dimensions("Frame Minor Angle").Value = Math.PI / 2 - w.Dimensions("Frame Major Angle").Value

                End Select
            Next

        End If

    End Sub

    ''' <summary>
    ''' Fits a circular arc of radius Overall Frame Radius that passes through the full height at
    ''' one edge of the set and through the base at the other. Each window's and mull's heights are
    ''' then read off that arc. Frmpoint is the horizontal distance from the arc's centre to the
    ''' set's tall edge, and Frmreducepoint is how far the centre sits below the set's base.
    ''' </summary>
    Public Sub FillQuarterEyebrow(ByVal windowset As AWindowset)
        If windowset.Width > 0 And windowset.Height > 0 Then
            Dim w As Window, m As Mull, radius As Mull.Radius
            Dim lowRad As Double, highRad As Double
            Dim Frmpoint As Double, Frmreducepoint As Double, thetaObtuse As Double, thetaMull As Double, compoundangle As Double

            thetaObtuse = Math.Atan(windowset.Width / windowset.Height)
            ' This is half the angle the set's diagonal subtends at the centre. Asin needs the
            ' radius to be at least half the diagonal; otherwise it returns NaN, and so does every
            ' result below.
            thetaMull = Math.Asin(Math.Sqrt(windowset.Width ^ 2 + windowset.Height ^ 2) / 2 / windowset.Dimensions("Overall Frame Radius").Value)

            compoundangle = (Math.PI / 2) - thetaMull
            ' Example: width 30, height 40 and radius 50 give a diagonal of 50, thetaObtuse about
            ' 0.644 and thetaMull = Asin(0.5), about 0.524. That makes compoundangle - thetaObtuse
            ' about 0.404, Frmpoint about 19.64 and Frmreducepoint about 45.98 - 40 = 5.98. The
            ' arc then reaches Sqrt(2500 - 19.64^2) - 5.98 = 40 at the tall edge and about 0 at
            ' the edge 30 further out.
            Frmpoint = windowset.Dimensions("Overall Frame Radius").Value * _
                            Math.Sin(compoundangle - thetaObtuse)
            Frmreducepoint = windowset.Dimensions("Overall Frame Radius").Value * Math.Cos(compoundangle - thetaObtuse) - windowset.Height

            '.........  Window Geometry  .........
            For Each w In windowset.Windows
                ' Frame X-Axis is the horizontal distance from the centre to the window's edge
                ' nearest it. For a LEFT-facing window the centre lies beyond the set's right
                ' edge; for any other facing it lies beyond the left edge.
                If w.Facing = FacingTypes.LEFT Then
                    w.Dimensions("Frame X-Axis").Value = Frmpoint + windowset.StartX + windowset.Width - w.StartX - w.Width
                Else
                    w.Dimensions("Frame X-Axis").Value = Frmpoint + w.StartX - windowset.StartX
                End If

                w.Dimensions("Frame Y-Axis").Value = Frmreducepoint

                w.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value

                ' The arc's height at that nearer edge, measured from the set's base, gives the
                ' window's tall side.
                w.Dimensions("Frame Height").Value = Math.Sqrt(w.Dimensions("Frame Radius").Value ^ 2 - (w.Dimensions("Frame X-Axis").Value) ^ 2) - w.Dimensions("Frame Y-Axis").Value

                Select Case w.WindowType
                    ' Only the two-wall-sides type gets a short side, taken one window width
                    ' further from the centre. The arch-with-wall-side case leaves its short side
                    ' as it was.
                    Case WindowTypes.BELOW_SPRINGLINE_QUARTER_ELLIPTICAL_ARCH_WITH_WALL_SIDE
                    Case WindowTypes.BELOW_SPRINGLINE_QUARTER_ELLIPSE_WITH_TWO_WALL_SIDES
                        w.Dimensions("Frame Short Side").Value = Math.Sqrt(w.Dimensions("Frame Radius").Value ^ 2 _
                                        - (w.Dimensions("Frame X-Axis").Value + w.Width) ^ 2) - w.Dimensions("Frame Y-Axis").Value
                End Select
            Next

            '.........  Mull Geometry  .........
            For Each m In windowset.mulls
                radius = New Mull.Radius
                ' The centre lies Frmreducepoint below the set's base, and the arc uses the set's
                ' radius.
                radius.YCenter = windowset.StartY - Frmreducepoint
                radius.MullRadius = windowset.Dimensions("Overall Frame Radius").Value

                ' Mulls follow the set's Facing, whereas the windows above used their own.
                If windowset.Facing = FacingTypes.LEFT Then
                    radius.XCenter = windowset.StartX + windowset.Width + Frmpoint
                    ' Acos gives each mull edge's angle on the circle. In both branches highRad
                    ' belongs to the mull's right edge and lowRad to its left edge, so lowRad is
                    ' the larger angle.
                    highRad = Math.Acos((m.StartX + m.Width - radius.XCenter) / radius.MullRadius)

                    lowRad = Math.Acos((m.StartX - radius.XCenter) / radius.MullRadius)

                    ' The mull height is taken at the edge nearer the centre, which is its tall
                    ' side.
                    m.Height = Math.Sqrt(radius.MullRadius ^ 2 _
                                    - (Frmpoint + (windowset.StartX + windowset.Width _
                                    - m.StartX - m.Width)) ^ 2) - Frmreducepoint

                Else
                    radius.XCenter = windowset.StartX - Frmpoint
                    ' With the centre to the left, Pi - Acos(-u) equals Acos(u), so these again
                    ' give the angles of the right and left edges.
                    highRad = Math.PI - Math.Acos((radius.XCenter - m.StartX - m.Width) / radius.MullRadius)
                    lowRad = Math.PI - Math.Acos((radius.XCenter - m.StartX) / radius.MullRadius)
                    m.Height = Math.Sqrt(radius.MullRadius ^ 2 _
                                        - (Frmpoint + (m.StartX - windowset.StartX)) ^ 2) - Frmreducepoint
                End If

                radius.StartAngle = highRad
                ' EndAngle holds a sweep, not an end position: the arc runs from highRad through
                ' lowRad - highRad radians.
                radius.EndAngle = lowRad - highRad

                m.SetShape(radius)
            Next
        Else
            ' Without a usable size the mulls get zero height and keep their old shapes.
            For Each m As Mull In windowset.mulls
                m.Height = 0
            Next
        End If

    End Sub

    ''' <summary>
    ''' Works like FillQuarterEyebrow, but the arc runs from the full height at the tall edge down
    ''' to Overall Frame Short Side at the other edge, and every window gets a short side.
    ''' </summary>
    Public Sub FillQuarterEyebrowAboveSpringline(ByVal windowset As AWindowset)
        '.........  Purpose:  To base the radius of the eyebrow on the width for the call dimensions  .........
        '.........  Get the Resulting Radius  .........
        If windowset.Windows.Count = 1 Then
            If Not windowset.Windows.Item(0).Dimensions("Call Width") Is Nothing Then
                If windowset.Windows.Item(0).Dimensions("Call Width").Value > 0 Then
                    ' The radius is recomputed from the Call Width only for a set with exactly one
                    ' window whose Call Width is positive. The new value goes through
                    ' DimensionChangeLogic only when it differs, so an unchanged radius triggers
                    ' no further updates.
                    Dim resultingradius As Single = GetRadiusfromWidth(windowset, "Quarter")
                    If resultingradius > 0 And resultingradius <> windowset.Dimensions("Overall Frame Radius").Value Then
                        windowset.Dimensions("Overall Frame Radius").Value = resultingradius
                        windowset.DimensionChangeLogic(windowset.Dimensions("Overall Frame Radius"), windowset.Dimensions("Overall Frame Radius"))
                    End If
                End If
            End If
        End If

        If windowset.Width > 0 And windowset.Height > 0 Then
            Dim w As Window, m As Mull, radius As Mull.Radius
            Dim lowRad As Double, highRad As Double
            Dim Frmpoint As Double, Frmreducepoint As Double, thetaObtuse As Double, thetaMull As Double, compoundangle As Double

            ' The rise here is the height minus the short side, while Frmreducepoint still
            ' subtracts the full height. Example: width 40, height 40, short side 10 and radius 50
            ' give Frmpoint about 5.98 and Frmreducepoint about 9.64. The arc is then 40 high at
            ' the tall edge and Sqrt(2500 - 45.98^2) - 9.64, about 10, at the far edge.
            thetaObtuse = Math.Atan(windowset.Width / _
                            (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))
            thetaMull = Math.Asin(Math.Sqrt(windowset.Width ^ 2 + _
                (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / 2 / windowset.Dimensions("Overall Frame Radius").Value)

            compoundangle = (Math.PI / 2) - thetaMull
            Frmpoint = windowset.Dimensions("Overall Frame Radius").Value * _
                            Math.Sin(compoundangle - thetaObtuse)
            Frmreducepoint = windowset.Dimensions("Overall Frame Radius").Value * Math.Cos(compoundangle - thetaObtuse) - windowset.Height

            '.........  Window Geometry  .........
            For Each w In windowset.Windows
                If w.Facing = FacingTypes.LEFT Then
                    w.Dimensions("Frame X-Axis").Value = Frmpoint + windowset.StartX + windowset.Width - w.StartX - w.Width
                Else
                    w.Dimensions("Frame X-Axis").Value = Frmpoint + w.StartX - windowset.StartX
                End If

                w.Dimensions("Frame Y-Axis").Value = Frmreducepoint

                w.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value

                w.Dimensions("Frame Height").Value = Math.Sqrt(w.Dimensions("Frame Radius").Value ^ 2 - (w.Dimensions("Frame X-Axis").Value) ^ 2) - w.Dimensions("Frame Y-Axis").Value

                ' Every window gets a short side here, with no window-type check, taken at its
                ' edge farther from the centre.
                w.Dimensions("Frame Short Side").Value = Math.Sqrt(w.Dimensions("Frame Radius").Value ^ 2 _
                                - (w.Dimensions("Frame X-Axis").Value + w.Width) ^ 2) - w.Dimensions("Frame Y-Axis").Value

            Next

            '.........  Mull Geometry  .........
            For Each m In windowset.mulls
                ' This mull pass matches FillQuarterEyebrow: the centre sits Frmreducepoint below
                ' the base, and the mull height is taken at the edge nearer the centre.
                radius = New Mull.Radius
                radius.YCenter = windowset.StartY - Frmreducepoint
                radius.MullRadius = windowset.Dimensions("Overall Frame Radius").Value

                If windowset.Facing = FacingTypes.LEFT Then
                    radius.XCenter = windowset.StartX + windowset.Width + Frmpoint
                    highRad = Math.Acos((m.StartX + m.Width - radius.XCenter) / radius.MullRadius)

                    lowRad = Math.Acos((m.StartX - radius.XCenter) / radius.MullRadius)

                    m.Height = Math.Sqrt(radius.MullRadius ^ 2 _
                                    - (Frmpoint + (windowset.StartX + windowset.Width _
                                    - m.StartX - m.Width)) ^ 2) - Frmreducepoint

                Else
                    radius.XCenter = windowset.StartX - Frmpoint
                    highRad = Math.PI - Math.Acos((radius.XCenter - m.StartX - m.Width) / radius.MullRadius)
                    lowRad = Math.PI - Math.Acos((radius.XCenter - m.StartX) / radius.MullRadius)
                    m.Height = Math.Sqrt(radius.MullRadius ^ 2 _
                                        - (Frmpoint + (m.StartX - windowset.StartX)) ^ 2) - Frmreducepoint
                End If

                radius.StartAngle = highRad
                radius.EndAngle = lowRad - highRad

                m.SetShape(radius)
            Next

        Else
            For Each m As Mull In windowset.mulls
                m.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Supports the "Quarter Round" Frame.
    ''' </summary>
    Public Sub FillQuarterRound(ByVal windowset As AWindowset)
        ' The height is locked and forced to the width, because the arc's radius is the set width.
        ' The copy is skipped when the width is not positive, so the old height is kept.
        windowset.Dimensions("Overall Frame Height").Locked = True

        If windowset.Width > 0 Then windowset.Dimensions("Overall Frame Height").Value = windowset.Width

        If windowset.Width > 0 And windowset.Height > 0 Then
            Dim w As Window, m As Mull, radius As Mull.Radius
            Dim lowRad As Double, highRad As Double

            For Each w In windowset.Windows
                Select Case w.WindowType
                    ' A half radial window is as tall as it is wide, and its radius is reduced by
                    ' its Frame Radius Point Offset.
                    Case WindowTypes.HALF_RADIAL
                        w.Dimensions("Frame Height").Value = w.Width
                        w.Dimensions("Frame Radius").Value = w.Width - w.Dimensions("Frame Radius Point Offset").Value

                    Case WindowTypes.RADIUS_RIGHT_SIDE
                        ' The centre sits at the set's corner at base level (Y-Axis 0), and the
                        ' radius is the set width. A right-side window is taken to sit at the far
                        ' end, with its near edge W - w from the centre. Example: a set 60 wide
                        ' and a window 20 wide give X-Axis 40 and a height of Sqrt(3600 - 1600),
                        ' about 44.72.
                        w.Dimensions("Frame X-Axis").Value = windowset.Width - w.Width
                        w.Dimensions("Frame Y-Axis").Value = 0
                        w.Dimensions("Frame Radius").Value = windowset.Width
                        w.Dimensions("Frame Height").Value = Math.Sqrt(w.Dimensions("Frame Radius").Value ^ 2 - (w.Dimensions("Frame X-Axis").Value) ^ 2) - w.Dimensions("Frame Y-Axis").Value

                    Case WindowTypes.RADIUS_LEFT_SIDE
                        ' Example: a 20-wide window at the centre side of a 60-wide set has X-Axis
                        ' 0, height 60 and short side Sqrt(3600 - 400), about 56.57.
                        If windowset.Facing = FacingTypes.LEFT Then
                            w.Dimensions("Frame X-Axis").Value = windowset.StartX + windowset.Width - w.StartX - w.Width
                        Else
                            w.Dimensions("Frame X-Axis").Value = w.StartX - windowset.StartX
                        End If
                        w.Dimensions("Frame Y-Axis").Value = 0
                        w.Dimensions("Frame Radius").Value = windowset.Width
                        w.Dimensions("Frame Height").Value = Math.Sqrt(w.Dimensions("Frame Radius").Value ^ 2 - (w.Dimensions("Frame X-Axis").Value) ^ 2) - w.Dimensions("Frame Y-Axis").Value
                        w.Dimensions("Frame Short Side").Value = Math.Sqrt(w.Dimensions("Frame Radius").Value ^ 2 - (w.Dimensions("Frame X-Axis").Value + w.Width) ^ 2) - w.Dimensions("Frame Y-Axis").Value

                End Select
            Next

            For Each m In windowset.mulls
                radius = New Mull.Radius
                ' Mull arcs share the windows' circle: the centre is at the set's tall-side corner
                ' on its base line, and the radius is the set width. Angles, sweep and tall-side
                ' height are found as in FillQuarterEyebrow, but with no vertical offset.
                If windowset.Facing = FacingTypes.LEFT Then
                    radius.XCenter = windowset.StartX + windowset.Width
                    radius.YCenter = windowset.StartY
                    radius.MullRadius = windowset.Width
                    highRad = Math.Acos((m.StartX + m.Width - radius.XCenter) / radius.MullRadius)
                    lowRad = Math.Acos((m.StartX - radius.XCenter) / radius.MullRadius)
                    m.Height = Math.Sqrt(radius.MullRadius ^ 2 - (windowset.StartX + windowset.Width - m.StartX - m.Width) ^ 2)
                Else
                    radius.XCenter = windowset.StartX
                    radius.YCenter = windowset.StartY
                    radius.MullRadius = windowset.Width
                    highRad = Math.PI - Math.Acos((radius.XCenter - m.StartX - m.Width) / radius.MullRadius)
                    lowRad = Math.PI - Math.Acos((radius.XCenter - m.StartX) / radius.MullRadius)
                    m.Height = Math.Sqrt(radius.MullRadius ^ 2 - (m.StartX - windowset.StartX) ^ 2)
                End If

                radius.StartAngle = highRad
                radius.EndAngle = lowRad - highRad

                m.SetShape(radius)
            Next

        Else
            ' Without a usable width and height the mulls get zero height.
            For Each m As Mull In windowset.mulls
                m.Height = 0
            Next
        End If
    End Sub

#End Region

#End Region

End Class
