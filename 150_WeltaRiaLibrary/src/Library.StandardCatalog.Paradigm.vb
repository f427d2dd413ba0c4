' Fill routines for a partial Library class that recompute the derived frame dimensions of a
' windowset, its windows and its mulls for one shape family: gothic eyebrow and half round (each
' with an above-springline variant), plus hexagon. Each routine reads the set's width, height and
' named overall dimensions and derives circle parameters: the radius and the horizontal and
' vertical offsets of the arc center. It then writes per-window values such as Frame X-Axis, Frame
' Y-Axis, Frame Height and Frame Short Side according to window type, and gives each mull a height
' plus an arc or pointed-top shape through SetShape. Windows and mulls must already carry their
' StartX, Width, WindowType and Facing, because every value is computed from those positions. When
' the inputs they need are not positive, the four arc routines set every mull height to zero
' instead, and locking or unlocking Overall Frame Height is also decided here.
Option Strict Off
Option Explicit On 

Imports System.Drawing
Partial Public Class Library : Inherits VSALibrary
#Region "Catalog"

#Region "Paradigm Catalog - Fill"

    ''' <summary>
    ''' Fits a pointed arch of radius Overall Frame Radius through the springline corners and the
    ''' peak at the set's center. Each half is an arc whose circle center lies on the other side of
    ''' the center line, MullX across and MullY below the springline. Example: width 60, height 40
    ''' and radius 50 give MullX ≈ 19.64 and MullY ≈ 5.98. A circle centered at (-19.64, -5.98) from
    ''' the bottom center then passes through both (0, 40) and (30, 0) at distance 50.
    ''' </summary>
    Public Sub FillGothicEyebrow(ByVal windowset As AWindowset)
        Dim mull As Mull
        Dim Win As Window
        Dim MullAHd As Double
        Dim MullAHdOffset As Double
        Dim WindowAHd As Double
        Dim StartAngle As Double
        ' These Single variables receive Double results from Math through implicit narrowing,
        ' which Option Strict Off permits.
        Dim MullX As Single
        Dim MullY As Single

        ' And evaluates all three operands, so the radius dimension is looked up even when width
        ' or height is zero; any failing test sends control to the Else branch that flattens the
        ' mulls.
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Radius").Value > 0 Then
            ' Only a set that can grow and has an Overall Frame Width dimension gets its height
            ' unlocked here.
            If Not windowset.Dimensions("Overall Frame Width") Is Nothing AndAlso windowset.GrowSize Then
                windowset.Dimensions("Overall Frame Height").Locked = False
            End If

            ' Angle between the vertical center line and the chord from a springline corner (half
            ' width across, full height up) to the peak; 60 wide by 40 high gives atan(30/40) ≈
            ' 36.87°.
            WindowAHd = Math.Atan(windowset.Width / 2 / windowset.Height)
            ' Angle between that chord and the radius to the circle center, 90° minus asin(half
            ' chord / radius). The Asin argument stays in range only while the radius is at least
            ' half the chord, 25 in the 60 by 40 example, where radius 50 gives 60°.
            MullAHd = (Math.PI / 2) - Math.Asin(Math.Sqrt((windowset.Width / 2) ^ 2 + (windowset.Height ^ 2)) / 2 / windowset.Dimensions("Overall Frame Radius").Value)
            ' The difference of the two angles is the tilt of the radius from the peak off
            ' vertical; its horizontal part is how far the circle center sits across the center
            ' line, 50·sin 23.13° ≈ 19.64.
            MullX = windowset.Dimensions("Overall Frame Radius").Value * Math.Sin(MullAHd - WindowAHd)
            ' Vertical part minus the height leaves the depth of the circle center below the
            ' springline, 50·cos 23.13° − 40 ≈ 5.98; every later height is a circle height minus
            ' this value.
            MullY = windowset.Dimensions("Overall Frame Radius").Value * Math.Cos(MullAHd - WindowAHd) - windowset.Height

            ' Every window first gets the shared radius and center depth, then type-specific
            ' values.
            For Each Win In windowset.Windows
                Win.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value
                Win.Dimensions("Frame Y-Axis").Value = MullY

                Select Case Win.WindowType
                    ' A full eyebrow window copies the set's height and MullX unchanged.
                    Case WindowTypes.Fixed_Gothic_Eyebrow
                        Win.Dimensions("Frame Height").Value = windowset.Height
                        Win.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value
                        Win.Dimensions("Frame X-Axis").Value = MullX
                    ' Corner window at an outer edge: its inner edge lies Width/2 − Win.Width from
                    ' the center line, so its distance from the opposite-side circle center is
                    ' MullX plus that. With a window 20 wide in the example this is 29.64, giving
                    ' height √(2500 − 878.5) − 5.98 ≈ 34.29.
                    Case WindowTypes.Fixed_Radius_Triangle_Top
                        Win.Dimensions("Frame X-Axis").Value = MullX + windowset.Width / 2 - Win.Width
                        Win.Dimensions("Frame Height").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - Win.Dimensions("Frame X-Axis").Value ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                    ' Triangle-top window keeps the full height at its peak; its short side is the
                    ' circle height at half its own width from the circle center.
                    Case WindowTypes.Fixed_Triangle_Top
                        Win.Dimensions("Frame X-Axis").Value = Win.Width / 2
                        Win.Dimensions("Frame Height").Value = windowset.Height
                        Win.Dimensions("Frame Short Side").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - (Win.Width / 2) ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                    ' Half eyebrow: short side is the circle height at Win.Width/2 + MullX from
                    ' the circle center, minus the center depth.
                    Case WindowTypes.Fixed_Half_Gothic_Eyebrow
                        Win.Dimensions("Frame X-Axis").Value = MullX
                        Win.Dimensions("Frame Height").Value = windowset.Height
                        Win.Dimensions("Frame Short Side").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - (Win.Width / 2 + Win.Dimensions("Frame X-Axis").Value) ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                    ' Frame X-Axis is the horizontal distance from the circle center to the window
                    ' edge nearer the center line; Facing picks which side the window's StartX is
                    ' measured from.
                    Case WindowTypes.Fixed_Parallelogram
                        If Win.Facing = FacingTypes.Left Then
                            Win.Dimensions("Frame X-Axis").Value = windowset.Width / 2 - Win.StartX - Win.Width + MullX
                        Else
                            Win.Dimensions("Frame X-Axis").Value = Win.StartX - windowset.Width / 2 + MullX
                        End If

                        ' Frame Height is the arc height at that nearer edge, and Frame Short Side
                        ' the lower height one window width farther out.
                        Win.Dimensions("Frame Height").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - Win.Dimensions("Frame X-Axis").Value ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                        Win.Dimensions("Frame Short Side").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - (Win.Dimensions("Frame X-Axis").Value + Win.Width) ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                End Select
            Next
            ' Each mull gets fresh shape objects, and exactly one is passed to SetShape depending
            ' on where the mull sits against the set's center line.
            For Each mull In windowset.mulls
                Dim mullattrs As Mull.Radius = New Mull.Radius
                Dim MullHeight As New Mull.PointTop
                If mull.StartX <= windowset.StartX + windowset.Width / 2 Then
                    ' A mull straddling the center line, left edge at or before it and right edge
                    ' at or after it, sits under the peak and gets a pointed top.
                    If mull.StartX + mull.Width >= windowset.StartX + windowset.Width / 2 Then
                        MullHeight.Width = (mull.Width)
                        ' At distance MullX from the circle center the arc is at its peak, so this
                        ' height equals the set height, 40 in the example.
                        mull.Height = Math.Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - MullX ^ 2) - MullY
                        ' Drop from the peak to the arc half a mull width out gives the depth of
                        ' the pointed top; MullRadius is never assigned in this branch, which
                        ' later selects the point-top shape.
                        MullHeight.PeakHeight = Math.Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - MullX ^ 2) - Math.Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - (MullX + mull.Width / 2) ^ 2) 'add height
                    Else 'mull goes outside windowset center to left
                        ' A mull wholly left of center follows the left half of the arch, whose
                        ' circle center lies MullX to the right of the set's center.
                        mullattrs.XCenter = windowset.StartX + windowset.Width / 2 + MullX 'windowstart+windowwidth/2+mull offset
                        mullattrs.YCenter = windowset.StartY - MullY 'set baseline
                        mullattrs.MullRadius = windowset.Dimensions("Overall Frame Radius").Value
                        ' Angles are measured on the circle from the positive X direction, and a
                        ' point left of the circle center has angle π − acos(dx/R). This one is
                        ' the mull's right edge and StartAngle its left edge; 180·π/180 is just π.
                        MullAHdOffset = 180 * Math.PI / 180 - Math.Acos((mullattrs.XCenter - mull.StartX - mull.Width) / mullattrs.MullRadius)
                        StartAngle = 180 * Math.PI / 180 - Math.Acos((mullattrs.XCenter - mull.StartX) / mullattrs.MullRadius)
                        ' Height is taken at the mull's right edge, the higher side on the left
                        ' half of the arch.
                        mull.Height = Math.Sqrt((mullattrs.MullRadius) ^ 2 - (mullattrs.XCenter - mull.StartX - mull.Width) ^ 2) - MullY
                    End If
                Else 'mull is to right of windowset, origin point stays at windowstart+windowwidth/2-mullx
                    ' Mirror case using acos directly: with the set spanning 0 to 60 and a mull
                    ' from 40 to 42, the circle center is at 10.36. That gives 50.74° at the right
                    ' edge, 53.65° at the left edge and height 34.29 at the left edge.
                    mullattrs.XCenter = windowset.StartX + windowset.Width / 2 - MullX
                    mullattrs.YCenter = windowset.StartY - MullY
                    mullattrs.MullRadius = windowset.Dimensions("Overall Frame Radius").Value
                    MullAHdOffset = Math.Acos((mull.StartX + mull.Width - mullattrs.XCenter) / mullattrs.MullRadius)
                    StartAngle = Math.Acos((mull.StartX - mullattrs.XCenter) / mullattrs.MullRadius)
                    mull.Height = Math.Sqrt((mullattrs.MullRadius) ^ 2 - (mull.StartX - mullattrs.XCenter) ^ 2) - MullY
                End If
                ' The arc starts at the right edge and sweeps the positive difference to the left
                ' edge, 2.91° in the example. In the straddling case these angle variables still
                ' hold the previous mull's values, but that shape is not the one set.
                mullattrs.StartAngle = MullAHdOffset
                mullattrs.EndAngle = (StartAngle - MullAHdOffset)

                ' A positive radius marks the two side cases; the straddling case leaves it unset
                ' and gets the point-top shape.
                If mullattrs.MullRadius > 0 Then
                    mull.SetShape(mullattrs)
                Else
                    mull.SetShape(MullHeight)
                End If
                mullattrs = Nothing
                MullHeight = Nothing
            Next
        Else
            ' Without positive width, height and radius no shape is set; every mull is flattened.
            For Each mull In windowset.mulls
                mull.Height = 0
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same arch fitting as FillGothicEyebrow, but the arch rises from a springline Overall Frame
    ''' Short Side above the frame bottom, so the chord uses the rise Height − ShortSide. For a
    ''' single window it may first take the short side from a called-for width and set the height
    ''' lock from a called-for height.
    ''' </summary>
    Public Sub FillGothicEyebrowAboveSpringline(ByVal windowset As AWindowset)
        Dim mull As Mull
        Dim Win As Window
        Dim MullAHd As Double
        Dim MullAHdOffset As Double
        Dim WindowAHd As Double
        Dim StartAngle As Double
        Dim MullX, ShortSide As Single
        Dim MullY As Single

        ' Call Width and Call Height are consulted only when the set holds exactly one window.
        If windowset.Windows.Count = 1 Then
            If Not windowset.Windows.Item(0).Dimensions("Call Width") Is Nothing AndAlso windowset.Windows.Item(0).Dimensions("Call Width").Visible Then
                If windowset.Windows.Item(0).Dimensions("Call Width").Value > 0 Then
                    ' The CS-prefixed helper is tried first, called once to test and once to
                    ' store; a result of zero or less falls back to GetShortSidefromWidth.
                    If CSGetShortSidefromWidth(windowset) > 0 Then
                        ShortSide = CSGetShortSidefromWidth(windowset)
                    Else
                        ShortSide = GetShortSidefromWidth(windowset)
                    End If

                    ' The dimension is written and its change logic run only for a positive value
                    ' that differs from the current one, with the same dimension passed as both
                    ' arguments.
                    If ShortSide > 0 And ShortSide <> windowset.Dimensions("Overall Frame Short Side").Value Then
                        windowset.Dimensions("Overall Frame Short Side").Value = ShortSide
                        windowset.DimensionChangeLogic(windowset.Dimensions("Overall Frame Short Side"), windowset.Dimensions("Overall Frame Short Side"))
                    End If
                End If
            End If
            ' With GrowSize, a negative Call Height unlocks the overall height, while zero or
            ' positive locks it.
            If Not windowset.Windows.Item(0).Dimensions("Call Height") Is Nothing AndAlso windowset.GrowSize Then
                If windowset.Windows.Item(0).Dimensions("Call Height").Value < 0 Then
                    windowset.Dimensions("Overall Frame Height").Locked = False
                Else
                    windowset.Dimensions("Overall Frame Height").Locked = True
                End If
            End If
        End If

        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Radius").Value > 0 Then
            ' The chord now spans the rise above the short side: 60 wide and 50 high with short
            ' side 10 reproduces the 30-by-40 chord of the FillGothicEyebrow example.
            WindowAHd = Math.Atan(windowset.Width / 2 / (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))
            MullAHd = (Math.PI / 2) - Math.Asin(Math.Sqrt((windowset.Width / 2) ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / 2 / windowset.Dimensions("Overall Frame Radius").Value)
            MullX = windowset.Dimensions("Overall Frame Radius").Value * Math.Sin(MullAHd - WindowAHd)
            ' Subtracting the full height, not the rise, measures MullY from the frame bottom, so
            ' the window and mull formulas below match FillGothicEyebrow unchanged. In the example
            ' it is 45.98 − 50 = −4.02: the circle center lies 4.02 above the bottom, 5.98 below
            ' the springline.
            MullY = windowset.Dimensions("Overall Frame Radius").Value * Math.Cos(MullAHd - WindowAHd) - windowset.Height

            ' The window step repeats FillGothicEyebrow type for type; only MullX and MullY
            ' differ.
            For Each Win In windowset.Windows
                Win.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value
                Win.Dimensions("Frame Y-Axis").Value = MullY

                Select Case Win.WindowType
                    Case WindowTypes.Fixed_Gothic_Eyebrow
                        Win.Dimensions("Frame Height").Value = windowset.Height
                        Win.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value
                        Win.Dimensions("Frame X-Axis").Value = MullX
                    Case WindowTypes.Fixed_Radius_Triangle_Top
                        Win.Dimensions("Frame X-Axis").Value = MullX + windowset.Width / 2 - Win.Width
                        Win.Dimensions("Frame Height").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - Win.Dimensions("Frame X-Axis").Value ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                    Case WindowTypes.Fixed_Triangle_Top
                        Win.Dimensions("Frame X-Axis").Value = Win.Width / 2
                        Win.Dimensions("Frame Height").Value = windowset.Height
                        Win.Dimensions("Frame Short Side").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - (Win.Width / 2) ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                    Case WindowTypes.Fixed_Half_Gothic_Eyebrow
                        Win.Dimensions("Frame X-Axis").Value = MullX
                        Win.Dimensions("Frame Height").Value = windowset.Height
                        Win.Dimensions("Frame Short Side").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - (Win.Width / 2 + Win.Dimensions("Frame X-Axis").Value) ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                    Case WindowTypes.Fixed_Parallelogram
                        If Win.Facing = FacingTypes.Left Then
                            Win.Dimensions("Frame X-Axis").Value = windowset.Width / 2 - Win.StartX - Win.Width + MullX
                        Else
                            Win.Dimensions("Frame X-Axis").Value = Win.StartX - windowset.Width / 2 + MullX
                        End If

                        Win.Dimensions("Frame Height").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - Win.Dimensions("Frame X-Axis").Value ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                        Win.Dimensions("Frame Short Side").Value = Math.Sqrt(Win.Dimensions("Frame Radius").Value ^ 2 - (Win.Dimensions("Frame X-Axis").Value + Win.Width) ^ 2) - Win.Dimensions("Frame Y-Axis").Value
                End Select
            Next
            ' Mulls split three ways as in FillGothicEyebrow: straddling mulls get a pointed top,
            ' side mulls an arc on the opposite-centered circle.
            For Each mull In windowset.mulls
                Dim mullattrs As Mull.Radius = New Mull.Radius
                Dim MullHeight As New Mull.PointTop
                If mull.StartX <= windowset.StartX + windowset.Width / 2 Then
                    If mull.StartX + mull.Width >= windowset.StartX + windowset.Width / 2 Then
                        MullHeight.Width = (mull.Width)
                        mull.Height = Math.Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - MullX ^ 2) - MullY
                        MullHeight.PeakHeight = Math.Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - MullX ^ 2) - Math.Sqrt((windowset.Dimensions("Overall Frame Radius").Value) ^ 2 - (MullX + mull.Width / 2) ^ 2) 'add height
                    Else 'mull goes outside windowset center to left
                        mullattrs.XCenter = windowset.StartX + windowset.Width / 2 + MullX 'windowstart+windowwidth/2+mull offset
                        mullattrs.YCenter = windowset.StartY - MullY 'set baseline
                        mullattrs.MullRadius = windowset.Dimensions("Overall Frame Radius").Value
                        MullAHdOffset = 180 * Math.PI / 180 - Math.Acos((mullattrs.XCenter - mull.StartX - mull.Width) / mullattrs.MullRadius)
                        StartAngle = 180 * Math.PI / 180 - Math.Acos((mullattrs.XCenter - mull.StartX) / mullattrs.MullRadius)
                        mull.Height = Math.Sqrt((mullattrs.MullRadius) ^ 2 - (mullattrs.XCenter - mull.StartX - mull.Width) ^ 2) - MullY
                    End If
                Else 'mull is to right of windowset, origin point stays at windowstart+windowwidth/2-mullx
                    mullattrs.XCenter = windowset.StartX + windowset.Width / 2 - MullX
                    mullattrs.YCenter = windowset.StartY - MullY
                    mullattrs.MullRadius = windowset.Dimensions("Overall Frame Radius").Value
                    MullAHdOffset = Math.Acos((mull.StartX + mull.Width - mullattrs.XCenter) / mullattrs.MullRadius)
                    StartAngle = Math.Acos((mull.StartX - mullattrs.XCenter) / mullattrs.MullRadius)
                    mull.Height = Math.Sqrt((mullattrs.MullRadius) ^ 2 - (mull.StartX - mullattrs.XCenter) ^ 2) - MullY
                End If
                mullattrs.StartAngle = MullAHdOffset
                mullattrs.EndAngle = (StartAngle - MullAHdOffset)

                If mullattrs.MullRadius > 0 Then
                    mull.SetShape(mullattrs)
                Else
                    mull.SetShape(MullHeight)
                End If
                mullattrs = Nothing
                MullHeight = Nothing
            Next
        Else
            ' Non-positive size or radius flattens the mulls.
            For Each mull In windowset.mulls
                mull.Height = 0
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fits a semicircle of radius Width/2 centered on the set's bottom center. It sets the overall
    ''' height from the window count, fills each window by type and gives every mull an arc shape.
    ''' </summary>
    Public Sub FillHalfRound(ByVal windowset As AWindowset)
        Dim mull As Mull
        Dim Win As Window = Nothing
        ' The height is locked before any check, so it stays locked even when the width is zero.
        windowset.Dimensions("Overall Frame Height").Locked = True
        If windowset.Width > 0 Then
            ' One window: half width less the first window's radius point offset, so 60 wide with
            ' offset 0 gives 30. Two windows: the first window's width. Three or more: half the
            ' width.
            If windowset.NumberWide = 1 Then
                windowset.Dimensions("Overall Frame Height").Value = windowset.Width / 2 - windowset.Windows.Item(0).Dimensions("Frame Radius Point Offset").Value
            ElseIf windowset.NumberWide = 2 Then
                windowset.Dimensions("Overall Frame Height").Value = windowset.Windows.Item(0).Width
            Else
                windowset.Dimensions("Overall Frame Height").Value = windowset.Width / 2
            End If

            ' win and Win are the same variable because VB names are case-insensitive; after this
            ' loop it refers to the last window, whose Frame Radius the mull loop reads.
            For Each win In windowset.Windows
                Select Case win.WindowType
                    ' Centered triangle-top window: Y-Axis zero puts the circle center on the
                    ' frame bottom, and the short side is the circle height at half the window's
                    ' width.
                    Case WindowTypes.Fixed_Triangle_Top
                        win.Dimensions("Frame X-Axis").Value = win.Width / 2
                        win.Dimensions("Frame Y-Axis").Value = 0
                        win.Dimensions("Frame Height").Value = windowset.Width / 2
                        win.Dimensions("Frame Radius").Value = windowset.Width / 2
                        win.Dimensions("Frame Short Side").Value = Math.Sqrt(((windowset.Width / 2) ^ 2) - (win.Width / 2) ^ 2) - win.Dimensions("Frame Y-Axis").Value
                    ' The full half-round window spans the set width; its height adds its own
                    ' radius point offset to the radius.
                    Case WindowTypes.HalfRound
                        win.Dimensions("Frame Width").Value = windowset.Width
                        win.Dimensions("Frame Height").Value = windowset.Width / 2 + win.Dimensions("Frame Radius Point Offset").Value
                        win.Dimensions("Frame Radius").Value = windowset.Width / 2
                    ' Side window: its inner edge sits Width/2 − Win.Width from center; with width
                    ' 60 and window 20 this is 10, and the height is √(900 − 100) ≈ 28.28.
                    Case WindowTypes.Fixed_Radius_Triangle_Top
                        win.Dimensions("Frame Radius").Value = windowset.Width / 2
                        win.Dimensions("Frame X-Axis").Value = windowset.Width / 2 - win.Width
                        win.Dimensions("Frame Y-Axis").Value = 0
                        win.Dimensions("Frame Height").Value = Math.Sqrt(((windowset.Width / 2) ^ 2) - (windowset.Width / 2 - win.Width) ^ 2)
                    ' Parallelogram: X-Axis is the distance from the set center to the window edge
                    ' nearer it, measured from the set's left edge for left-facing windows and
                    ' from its right edge otherwise; heights follow at that edge and one window
                    ' width farther out.
                    Case WindowTypes.Fixed_Parallelogram
                        win.Dimensions("Frame Radius").Value = windowset.Width / 2
                        If win.Facing = FacingTypes.Left Then
                            win.Dimensions("Frame X-Axis").Value = windowset.StartX + windowset.Width / 2 - win.StartX - win.Width
                        Else
                            win.Dimensions("Frame X-Axis").Value = win.StartX - windowset.StartX - windowset.Width / 2
                        End If
                        win.Dimensions("Frame Y-Axis").Value = 0
                        win.Dimensions("Frame Height").Value = Math.Sqrt((windowset.Width / 2) ^ 2 - win.Dimensions("Frame X-Axis").Value ^ 2) - win.Dimensions("Frame Y-Axis").Value
                        win.Dimensions("Frame Short Side").Value = Math.Sqrt((windowset.Width / 2) ^ 2 - (win.Dimensions("Frame X-Axis").Value + win.Width) ^ 2) - win.Dimensions("Frame Y-Axis").Value
                    Case WindowTypes.Radius_Triangle_Bottom
                        win.Dimensions("Frame Height").Value = win.Width
                        win.Dimensions("Frame Radius Point Offset").Value = 0                   'added because if win.radiuspoint offset was set to non zero user cannot change it
                        win.Dimensions("Frame Radius").Value = win.Width - win.Dimensions("Frame Radius Point Offset").Value
                End Select
            Next
            Dim mullAttr As Mull.Radius
            Dim angle1, angle2 As Double
            ' Every mull shares one circle centered at the set's bottom center, offset vertically
            ' by the first window's Frame Y-Axis.
            For Each mull In windowset.mulls
                mullAttr = New Mull.Radius
                'sets center of circle
                mullAttr.XCenter = windowset.StartX + windowset.Width / 2
                mullAttr.YCenter = windowset.StartY - windowset.Windows.Item(0).Dimensions("Frame Y-Axis").Value
                mullAttr.MullRadius = win.Dimensions("Frame Radius").Value
                If windowset.NumberWide = 2 Then
                    ' With two windows the radius is one less than the last window's Frame Radius,
                    ' and the height term R − Height then lifts the curve. Example: radius 29 and
                    ' height 30 with a mull from 29 to 31 on a set from 0 to 60 gives √840 + 1 ≈
                    ' 29.98.
                    mullAttr.MullRadius = win.Dimensions("Frame Radius").Value - 1
                End If
                'gets height of mull based on circle equation
                If mull.StartX < windowset.StartX + windowset.Width / 2 Then   'if mull is left of windowstart's x value  
                    angle1 = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX - mull.Width) / mullAttr.MullRadius) 'gets angle between right side of window and center of circle
                    angle2 = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX) / mullAttr.MullRadius)  'gets angle between left side of window and center of circle
                    ' Circle height at the mull's right edge minus (radius − set height), the
                    ' depth of the circle center below the frame bottom; radius 30, height 30 and
                    ' an edge 10 left of center give √800 ≈ 28.28.
                    mull.Height = Math.Sqrt((mullAttr.MullRadius) ^ 2 - (windowset.StartX + windowset.Width / 2 - mull.StartX - mull.Width) ^ 2) - (mullAttr.MullRadius - windowset.Height)   'gets height
                Else                                                                'if mull is right of windowstart's x value
                    angle1 = Math.Acos((mull.StartX + mull.Width - windowset.StartX - windowset.Width / 2) / mullAttr.MullRadius)    'gets angle between right side of window and center of circle
                    angle2 = Math.Acos((mull.StartX - windowset.StartX - windowset.Width / 2) / mullAttr.MullRadius)   'gets angle between left side of window and center of circle
                    mull.Height = Math.Sqrt((mullAttr.MullRadius) ^ 2 - (mull.StartX - windowset.StartX - windowset.Width / 2) ^ 2) - (mullAttr.MullRadius - windowset.Height) 'gets height
                End If
                ' The arc starts at the right-edge angle and sweeps the positive difference to the
                ' left edge, 3.95° in the two-window example.
                mullAttr.StartAngle = angle1                                    'start angle for right side
                mullAttr.EndAngle = angle2 - angle1                             'end angle for left side
                mull.SetShape(mullAttr)
            Next
        Else
            ' Zero width leaves no circle to follow, so the mulls are flattened.
            For Each mull In windowset.mulls
                mull.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Half round raised on straight sides: the semicircle of radius Width/2 sits Overall Frame
    ''' Short Side above the frame bottom, so height equals short side plus Width/2.
    ''' </summary>
    Public Sub FillHalfRoundAboveSpringline(ByVal windowset As AWindowset)
        Dim mull As Mull
        Dim win As Window
        If windowset.Width > 0 Then
            ' With two windows and a positive radius point offset, the set width is rebuilt as
            ' twice the first window's width less that offset.
            If (windowset.NumberWide = 2) AndAlso (windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value > 0) Then
                windowset.Width = (windowset.Windows(0).Width - windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value) * 2	'Can be locked or ...added to ensure that radius points are added
            End If

            ' Height wins when it exceeds half the width: 60 wide and 50 high gives short side 20.
            ' Otherwise a positive short side sets the height, so 60 wide with short side 10 gives
            ' 40. If neither holds, both stay as they are.
            If (windowset.Dimensions("Overall Frame Height").Value - windowset.Width / 2 > 0) Then ' CalcHieght
                windowset.Dimensions("Overall Frame Short Side").Value = windowset.Dimensions("Overall Frame Height").Value - windowset.Width / 2
            ElseIf windowset.Dimensions("Overall Frame Short Side").Value > 0 Then 'Calc Short side
                windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Width / 2
            End If
        End If

        ' Window and mull values are derived only when both width and height are positive.
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each win In windowset.Windows
                Select Case win.WindowType
                    ' Rectangle: the short side is the straight part below the arc.
                    Case WindowTypes.Rectangle
                        win.Dimensions("Frame Height").Value = windowset.Height
                        win.Dimensions("Frame Short Side").Value = windowset.Height - windowset.Width / 2
                        win.Dimensions("Frame Radius").Value = windowset.Width / 2
                    ' Y-Axis is minus the short side, so subtracting it adds the straight part:
                    ' short side = arc height at half the window width + Overall Frame Short Side.
                    Case WindowTypes.Fixed_Triangle_Top
                        win.Dimensions("Frame X-Axis").Value = win.Width / 2
                        win.Dimensions("Frame Y-Axis").Value = -windowset.Dimensions("Overall Frame Short Side").Value
                        win.Dimensions("Frame Height").Value = windowset.Height
                        win.Dimensions("Frame Radius").Value = windowset.Width / 2
                        win.Dimensions("Frame Short Side").Value = Math.Sqrt(((windowset.Width / 2) ^ 2) - (win.Width / 2) ^ 2) - win.Dimensions("Frame Y-Axis").Value
                    ' Radius equals the window width once the offset is forced to zero, and the
                    ' short side is read back from win.Height.
                    Case WindowTypes.Fixed_Half_Triangle
                        win.Dimensions("Frame Height").Value = windowset.Height
                        win.Dimensions("Frame Radius Point Offset").Value = 0			'added because if win.radiuspoint offset was set to non zero user cannot change it
                        win.Dimensions("Frame Radius").Value = win.Width - win.Dimensions("Frame Radius Point Offset").Value
                        win.Dimensions("Frame Short Side").Value = win.Height - win.Dimensions("Frame Radius").Value
                    ' Same X-Axis rule as in FillHalfRound; the Y-Axis is lowered by the short
                    ' side so both heights include the straight part.
                    Case WindowTypes.Fixed_Parallelogram
                        win.Dimensions("Frame Radius").Value = windowset.Width / 2
                        If win.Facing = FacingTypes.Left Then
                            win.Dimensions("Frame X-Axis").Value = windowset.StartX + windowset.Width / 2 - win.StartX - win.Width
                        Else
                            win.Dimensions("Frame X-Axis").Value = win.StartX - windowset.StartX - windowset.Width / 2
                        End If
                        win.Dimensions("Frame Y-Axis").Value = -windowset.Dimensions("Overall Frame Short Side").Value
                        win.Dimensions("Frame Height").Value = Math.Sqrt((windowset.Width / 2) ^ 2 - win.Dimensions("Frame X-Axis").Value ^ 2) - win.Dimensions("Frame Y-Axis").Value

                        ' When the far edge lands on the set's outer edge (to four decimals), the
                        ' arc height there is zero, so the short side is the set's straight part
                        ' itself. Comparing rounded values keeps floating error from handing the
                        ' square root a slightly negative number.
                        If Math.Round(windowset.Width / 2, 4) = Math.Round(win.Dimensions("Frame X-Axis").Value + win.Width, 4) Then     'if x offset is 0 make short side = over short height
                            win.Dimensions("Frame Short Side").Value = windowset.Dimensions("Overall Frame Short Side").Value
                        Else
                            win.Dimensions("Frame Short Side").Value = Math.Sqrt((windowset.Width / 2) ^ 2 - (win.Dimensions("Frame X-Axis").Value + win.Width) ^ 2) - win.Dimensions("Frame Y-Axis").Value
                        End If
                End Select
            Next
            ' Only sets of three or more windows get arc mulls; with one or two windows each mull
            ' runs the full set height.
            If windowset.NumberWide > 2 Then
                Dim mullAttr As Mull.Radius
                Dim angle1, angle2 As Double
                For Each mull In windowset.mulls
                    mullAttr = New Mull.Radius
                    'sets center of circle
                    mullAttr.XCenter = windowset.StartX + windowset.Width / 2
                    mullAttr.YCenter = windowset.StartY - windowset.Windows.Item(0).Dimensions("Frame Y-Axis").Value
                    ' The radius is half the width, so R − Height is negative (30 − 50 = −20) and
                    ' heights include the straight part: a mull edge 10 from center reaches √800 +
                    ' 20 ≈ 48.28.
                    mullAttr.MullRadius = windowset.Width / 2
                    'gets height of mull based on circle equation
                    If mull.StartX < windowset.StartX + windowset.Width / 2 Then   'if mull is left of windowstart's x value  
                        angle1 = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX - mull.Width) / mullAttr.MullRadius) 'gets angle between right side of window and center of circle
                        angle2 = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX) / mullAttr.MullRadius)  'gets angle between left side of window and center of circle
                        mull.Height = Math.Sqrt((mullAttr.MullRadius) ^ 2 - (windowset.StartX + windowset.Width / 2 - mull.StartX - mull.Width) ^ 2) - (mullAttr.MullRadius - windowset.Height)   'gets height
                    Else                                                                'if mull is right of windowstart's x value
                        angle1 = Math.Acos((mull.StartX + mull.Width - windowset.StartX - windowset.Width / 2) / mullAttr.MullRadius)    'gets angle between right side of window and center of circle
                        angle2 = Math.Acos((mull.StartX - windowset.StartX - windowset.Width / 2) / mullAttr.MullRadius)   'gets angle between left side of window and center of circle
                        mull.Height = Math.Sqrt((mullAttr.MullRadius) ^ 2 - (mull.StartX - windowset.StartX - windowset.Width / 2) ^ 2) - (mullAttr.MullRadius - windowset.Height) 'gets height
                    End If
                    mullAttr.StartAngle = angle1                                    'start angle for right side
                    mullAttr.EndAngle = angle2 - angle1                             'end angle for left side
                    mull.SetShape(mullAttr)
                Next
            Else
                For Each mull In windowset.mulls
                    mull.Height = windowset.Height
                Next
            End If
        Else
            ' Zero width or height flattens every mull.
            For Each mull In windowset.mulls
                mull.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets each window to the overall height and derives the side length of a regular hexagon from
    ''' it, half the flat-to-flat height over sin 60°; height 52 gives 26 / 0.866 ≈ 30.02.
    ''' </summary>
    Public Sub FillHexagon(ByVal windowset As AWindowset)
        Dim win As Window
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
            'Correct left fill window from setheight w/ new height
            For Each win In windowset.Windows
                win.Dimensions("Frame Height").Value = windowset.Dimensions("Overall Frame Height").Value
                ' The side length is computed from win.Height, read back after Frame Height is
                ' written.
                win.Dimensions("Frame Side Length").Value = CSng((win.Height / 2) / Math.Sin(60.0# * Math.PI / 180))
            Next
        End If
        ' The height is locked whether or not the windows were updated.
        windowset.Dimensions("Overall Frame Height").Locked = True
    End Sub
#End Region
#End Region
End Class
