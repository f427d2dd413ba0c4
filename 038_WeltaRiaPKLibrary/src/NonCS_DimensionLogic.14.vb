' Computes the geometry of shaped window sets (hexagon, triangles, pentagon, quarter ellipses and
' quarter eyebrows), filling each child window's frame dimensions from the set's overall
' dimensions. Each routine logs a marker and checks that the key overall sizes are positive. It
' then derives a slope, angle or circle from them and writes per-window values with
' SetValueAndAnsweredBy(..., AnsweredBy.Logic), so they are marked as computed rather than
' entered. Window position (StartX, Width, Facing) within the set picks which edge a value is
' measured from. Several routines reset mull heights to zero when the sizes are unusable and the
' set does not share vertical mulls.
Imports WeltaRia
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.VSAPKLibrary.DimensionFunctions
Imports WeltaRia.Launcher
Imports WeltaRia.VSAPKLibrary.CommandInitializer
Imports WeltaRia.Launcher.VSAObjects
Imports WeltaRia.MenuClient
Imports WeltaRia.Legacy15.LegacyHelperFunctions
Imports ZALDETIA.SvrLibraryWrapper
Imports WeltaRia.AspectUtilities
Imports WeltaRia.VSAPKLibrary.PopulationFunctions
Imports System.Adapters


Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary


#Region "fill functions"
    ''' <summary>
    ''' Gives every window the set's overall height and, where a window has a side-length dimension,
    ''' derives it from the window height. Both overall width and height must be positive or no
    ''' window is touched.
    ''' </summary>
    Public Overridable Sub FillHexagon(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[Hexagon]>")
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
            For Each Window As AWindow In windowset.Windows
                Window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value, AnsweredBy.Logic)
                If Not IsNothing(Window.Dimensions("Frame Side Length")) Then
                    ' The side length is half the window's height divided by the sine of the fixed
                    ' angle constant. Windows without this dimension are skipped rather than
                    ' failing.
                    Window.Dimensions("Frame Side Length").SetValueAndAnsweredBy(Window.Height / 2 / Math.Sin(1.0471975511965976), AnsweredBy.Logic)
                End If
            Next
        End If
        ' The overall height is locked on every call, even when the positive-size check failed and
        ' nothing was filled.
        windowset.Dimensions("Overall Frame Height").Locked = True
    End Sub

    ''' <summary>
    ''' Fills a gable-shaped set whose roof rises from both sides to a centre peak. Every window
    ''' gets the same pitch angle; centre windows span the peak, and side windows sit under one
    ''' sloping edge.
    ''' </summary>
    Public Overridable Sub FillIsoscelesTriangle(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[IsoscelesTriangle]>")
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
            ' Rise per unit run of each roof edge: overall height over half the overall width.
            ' Example: width 120, height 60 gives slope 1 and a pitch angle of atan(1).
            Dim dblSlope As Single = windowset.Dimensions("Overall Frame Height").Value / (windowset.Dimensions("Overall Frame Width").Value / 2)
            For Each Window As AWindow In windowset.Windows
                Window.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy(Math.Atan(dblSlope), AnsweredBy.Logic)

                Select Case Window.WindowType
                    Case WindowTypes.EquilateralTriangle, WindowTypes.PolygonRectangle
                        Window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Logic)
                        ' Centre windows are treated as symmetric about the peak, so the head
                        ' length is the hypotenuse over half the window width. Example: slope 1,
                        ' window width 40 gives sqrt(20² + 20²) ≈ 28.28.
                        Window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(Math.Sqrt((dblSlope * (Window.Width / 2)) ^ 2 + (Window.Width / 2) ^ 2), AnsweredBy.Logic)

                        If Window.WindowType = WindowTypes.PolygonRectangle Then
                            ' The short side is the set height less the rise over half the window.
                            ' Example: height 60, width 40, slope 1 gives 40.
                            Window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(windowset.Height - Window.Width / 2 * dblSlope, AnsweredBy.Logic)
                        End If
                    Case Else
                        If Not Window.Dimensions("Frame Short Side") Is Nothing Then
                            ' A right-facing window rises toward its right, so its short side is
                            ' the rise from the set's left edge to the window's left edge. A
                            ' left-facing window measures from the set's right edge to the
                            ' window's right edge instead.
                            If Window.Facing = FacingTypes.Right Then
                                Window.Dimensions("Frame Short Side").SetValueAndAnsweredBy((Window.StartX - windowset.StartX) * dblSlope, AnsweredBy.Logic)
                            Else
                                Window.Dimensions("Frame Short Side").SetValueAndAnsweredBy((windowset.StartX + windowset.Width - Window.StartX - Window.Width) * dblSlope, AnsweredBy.Logic)
                            End If
                            ' The tall side is the short side plus the rise across the window.
                            ' Example: starting 30 from the left with width 30 and slope 1 gives
                            ' short side 30 and height 60.
                            Window.Dimensions("Frame Height").SetValueAndAnsweredBy(Window.Dimensions("Frame Short Side").Value + Window.Width * dblSlope, AnsweredBy.Logic)
                        Else
                            ' Windows with no short side reach down to a point, so the height is
                            ' only the rise across the window width.
                            Window.Dimensions("Frame Height").SetValueAndAnsweredBy(Window.Width * dblSlope, AnsweredBy.Logic)
                        End If
                        ' Head length scales the full roof edge (half-width and height hypotenuse)
                        ' by the window width over half the set width.
                        Window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(Window.Width * Math.Sqrt((windowset.Width / 2) ^ 2 + windowset.Height ^ 2) / (windowset.Width / 2), AnsweredBy.Logic)
                End Select
            Next
        Else
            ' With unusable overall sizes, mulls are flattened, unless they are shared with
            ' another window set whose sizes still apply.
            If Not WindowsetsShareVMulls(windowset) Then
                For Each Mull As Mull In windowset.mulls
                    Mull.Height = 0
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Derives the height of an offset triangle from the first window's width and its two head
    ''' lengths. The result goes to both that window and the set's overall height.
    ''' </summary>
    Public Overridable Sub FillOffsetTriangle(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[OffsetTriangle]>")

        ' Only Windows(0) is read and written; any further windows are left as they are.
        If (Not windowset Is Nothing) AndAlso (windowset.Windows.Count > 0) Then
            Dim wd As AWindow = windowset.Windows(0)
            Dim dimWidth As Dimension = wd.Dimensions("Frame Width")
            Dim dimLeftHeadLength As Dimension = wd.Dimensions("Frame Left Head Length")
            Dim dimRightHeadLength As Dimension = wd.Dimensions("Frame Right Head Length")
            If (Not dimWidth Is Nothing) AndAlso (Not dimLeftHeadLength Is Nothing) _
                AndAlso (Not dimRightHeadLength Is Nothing) Then
                Dim fWidth As Single = dimWidth.Value
                Dim fLeftHeadLength As Single = dimLeftHeadLength.Value
                Dim fRightHeadLength As Single = dimRightHeadLength.Value
                ' All three inputs must be positive. Any missing dimension or non-positive value
                ' leaves the heights unchanged.
                If (fWidth > 0) AndAlso (fLeftHeadLength > 0) AndAlso (fRightHeadLength > 0) Then
                    Dim fHeightNew As Single = CalcOffsetTriangleHeight(fWidth, fLeftHeadLength, fRightHeadLength)
                    ' A non-positive result from CalcOffsetTriangleHeight is ignored, so a bad
                    ' combination of lengths never overwrites an existing height.
                    If (fHeightNew > 0) Then ' set the new height
                        Dim dimHeight As Dimension = wd.Dimensions("Frame Height")
                        If Not dimHeight Is Nothing Then
                            dimHeight.SetValueAndAnsweredBy(fHeightNew, AnsweredBy.Logic)
                        End If
                        dimHeight = windowset.Dimensions("Overall Frame Height")
                        If Not dimHeight Is Nothing Then
                            dimHeight.SetValueAndAnsweredBy(fHeightNew, AnsweredBy.Logic)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a pentagon set: vertical sides of the overall short-side height and a roof rising to a
    ''' centre peak. It sets window heights, short sides and head lengths, then positions and shapes
    ''' each vertical mull to follow the roof.
    ''' </summary>
    Public Overridable Sub FillPentagon(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[Pentagon]>")
        If Not IsNothing(windowset) Then
            If Not IsNothing(windowset.Dimensions) Then
                ' Each overall dimension is null-checked before its value is read, because a
                ' missing dimension would otherwise throw.
                If Not IsNothing(windowset.Dimensions("Overall Frame Width")) And Not IsNothing(windowset.Dimensions("Overall Frame Height")) And Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
                    If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                        ' Roof slope is the rise above the short side over half the width.
                        ' Example: width 100, height 80, short side 30 gives (80 - 30) / 50 = 1.
                        Dim dblSlope As Double = (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / (windowset.Dimensions("Overall Frame Width").Value / 2)
                        For Each Window As AWindow In windowset.Windows
                            Window.Dimensions("Frame Pitch Angle").Value = Math.Atan(dblSlope)
                            Select Case Window.WindowType
                                Case WindowTypes.PolygonRectangle
                                    Window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Logic)
                                    ' A centre window under the peak gets the full height. Its
                                    ' short side drops by the rise over half its width: width 20,
                                    ' slope 1 gives 80 - 10 = 70.
                                    Window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(windowset.Height - (Window.Width / 2 * dblSlope), AnsweredBy.Logic)
                                    ' Head length is the full roof edge scaled by half the window
                                    ' width over half the set width. Example: 10 / 50 × sqrt(50² +
                                    ' 50²) ≈ 14.14.
                                    Window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(Window.Width / 2 / (windowset.Width / 2) * Math.Sqrt((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2 + (windowset.Width / 2) ^ 2), AnsweredBy.Logic)
                                Case WindowTypes.HexagonRectangle
                                    ' Side windows take their height at the edge nearest the peak.
                                    ' The height is the set height less the rise between that edge
                                    ' and the centre line.
                                    If Window.Facing = FacingTypes.Right Then
                                        Window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height - ((windowset.StartX + (windowset.Width / 2) - Window.StartX - Window.Width) * dblSlope), AnsweredBy.Logic)
                                    Else '(Facing = Left)
                                        Window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height - ((Window.StartX - windowset.StartX - (windowset.Width / 2)) * dblSlope), AnsweredBy.Logic)
                                    End If
                                    ' The short side is the tall side less the rise across the
                                    ' window's width.
                                    Window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(Window.Dimensions("Frame Height").Value - (Window.Width * dblSlope), AnsweredBy.Logic)
                                    Window.Dimensions("Frame Head Length").SetValueAndAnsweredBy((Window.Width / (windowset.Width / 2)) * Math.Sqrt((windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2 + (windowset.Width / 2) ^ 2), AnsweredBy.Logic)
                            End Select
                        Next
                        ' Runs after every window is filled, so it sees all the short sides just
                        ' computed.
                        CleanShortSideAfterFill(windowset)

                        ' Mull i is placed at the right edge of window i. This needs at least one
                        ' more window than there are mulls.
                        For i As Integer = 0 To windowset.mulls.Count - 1
                            Dim vertMull As Mull = windowset.mulls(i)
                            vertMull.StartX = windowset.Windows(i).StartX + windowset.Windows(i).Width
                            vertMull.Width = windowset.GetVerticaMullWidth(i)
                            ' Integer i is compared with a fractional midpoint. Only an odd mull
                            ' count has a centre mull: 3 mulls make i = 1 the peak mull, while 2
                            ' mulls (midpoint 0.5) give two slope mulls.
                            If i = (windowset.mulls.Count - 1) / 2 Then
                                Dim peakMull As New Mull.PointTop
                                peakMull.Width = vertMull.Width
                                peakMull.PeakHeight = vertMull.Width / 2 * dblSlope
                                ' The peak mull's side height is measured in absolute Y (StartY
                                ' added). The rise over half the mull width is subtracted so both
                                ' sides meet the roof below the peak.
                                peakMull.LeftHeight = windowset.Height - (vertMull.Width / 2 * dblSlope) + windowset.StartY
                                peakMull.RightHeight = peakMull.LeftHeight
                                Dim ht As Single = peakMull.LeftHeight - windowset.StartY
                                ' A mull shared with another set starts at its own StartY, so the
                                ' gap between the two starting heights is added to keep its top on
                                ' this set's roof.
                                If WindowsetsShareVMulls(windowset) Then
                                    Dim htDiff As Single = windowset.StartY - vertMull.StartY
                                    vertMull.Height = ht + htDiff
                                Else
                                    vertMull.Height = ht
                                End If
                                vertMull.SetShape(peakMull)
                            Else
                                Dim slope As New Mull.Slope
                                ' Mulls left of centre rise to the right and mulls right of centre
                                ' rise to the left, matching the two roof edges.
                                If i < (windowset.mulls.Count - 1) / 2 Then
                                    slope.Facing = FacingTypes.Right
                                Else
                                    slope.Facing = FacingTypes.Left
                                End If
                                If slope.Facing = FacingTypes.Right Then
                                    ' A right-facing mull's low side is the short side plus the
                                    ' rise from the set's left edge to the mull. Its high side
                                    ' adds the rise across the mull width.
                                    slope.ShortSide = windowset.Dimensions("Overall Frame Short Side").Value + ((vertMull.StartX - windowset.StartX) * dblSlope)
                                    slope.TallSide = slope.ShortSide + (vertMull.Width * dblSlope)
                                Else
                                    ' A left-facing mull is measured from the set's right edge, so
                                    ' its tall side is computed first and the short side derived
                                    ' from it.
                                    slope.TallSide = windowset.Dimensions("Overall Frame Short Side").Value + ((windowset.StartX + windowset.Width - vertMull.StartX) * dblSlope)
                                    slope.ShortSide = slope.TallSide - (vertMull.Width * dblSlope)
                                End If
                                If WindowsetsShareVMulls(windowset) Then
                                    Dim htDiff As Single = windowset.StartY - vertMull.StartY
                                    slope.TallSide += htDiff
                                    slope.ShortSide += htDiff
                                End If
                                ' The vertical mull extends up to the higher end of its sloped
                                ' top.
                                vertMull.Height = slope.TallSide
                                vertMull.SetShape(slope)
                            End If

                        Next
                    Else
                        ' With any overall size not positive, unshared mulls are flattened to zero
                        ' height.
                        If Not WindowsetsShareVMulls(windowset) Then
                            For Each Mull As Mull In windowset.mulls
                                Mull.Height = 0
                            Next
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills rectangle-with-quarter-ellipse windows from the set's minor radius. It derives each
    ''' window's major radius and angles, and copies the major radius back to the set.
    ''' </summary>
    Public Overridable Sub FillQuarterEllipse(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[QuarterEllipse]>")
        ' fills the quarterellipse with logic
        If windowset.Width > 0 And windowset.Height > 0 Then
            ' Holds the window's radius point offset, which lowers the effective top before the
            ' angle is computed. Windows of other types are skipped.
            Dim intR As Single
            For Each windows As AWindow In windowset.Windows
                Select Case (windows.WindowType)
                    Case WindowTypes.RectangleQuarterEllipse
                        intR = windows.Dimensions("Frame Radius Point Offset").Value
                        windows.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Logic)
                        windows.Dimensions("Frame Minor Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Minor Radius").Value, AnsweredBy.Logic)
                        ' Major radius is the minor radius plus the remaining width divided by the
                        ' sine of the major angle. Example: width 100, height 100, offset 0, minor
                        ' 20 gives atan(80 / 80) × 2 = π/2 and radius 20 + 80 = 100.
                        windows.Dimensions("Frame Major Radius").SetValueAndAnsweredBy(windows.Dimensions("Frame Minor Radius").Value + ((windows.Width - windows.Dimensions("Frame Minor Radius").Value) / Math.Sin(Math.Atan(((windows.Height - intR - windows.Dimensions("Frame Minor Radius").Value) / (windows.Width - windows.Dimensions("Frame Minor Radius").Value))) * 2)), AnsweredBy.Logic)
                        ' When several quarter-ellipse windows exist, the last one processed sets
                        ' the overall major radius.
                        windowset.Dimensions("Overall Frame Major Radius").SetValueAndAnsweredBy(windows.Dimensions("Frame Major Radius").Value, AnsweredBy.Logic)
                        ' The major angle is twice the angle of the line from the minor radius
                        ' corner to the top of the window. It is stored so the minor angle can be
                        ' its complement.
                        windows.Dimensions("Frame Major Angle").SetValueAndAnsweredBy(Math.Atan(((windows.Height - intR - windows.Dimensions("Frame Minor Radius").Value) / (windows.Width - windows.Dimensions("Frame Minor Radius").Value))) * 2, AnsweredBy.Logic)
                        windows.Dimensions("Frame Minor Angle").SetValueAndAnsweredBy(Math.PI / 2 - windows.Dimensions("Frame Major Angle").Value, AnsweredBy.Logic)
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the quarter ellipse, but the curve starts above a vertical short side. The set first
    ''' takes its short side from the first window, then derives the minor radius from the width and
    ''' the rise above the short side.
    ''' </summary>
    Public Overridable Sub FillQuarterEllipseAboveSpringline(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[QuarterEllipseAboveSpringline]>")
        ' The first window's short side drives the set's value, so edits made on that window win
        ' over the overall dimension.
        If (windowset.Dimensions("Overall Frame Short Side").Value <> windowset.Windows(0).Dimensions("Frame Short Side").Value) Then
            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Windows(0).Dimensions("Frame Short Side").Value, AnsweredBy.Logic)
        End If
        ' fills the a quarter ellipse, above springline
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
            Dim dblDeltaX As Double
            Dim dblRadius As Double
            For Each windows As AWindow In windowset.Windows
                Select Case windows.WindowType
                    Case WindowTypes.RectangleQuarterEllipseAboveSpring
                        ' With D the rise above the short side, deltaX is half the amount by which
                        ' the diagonal exceeds W - D. Example: W = 40, D = 30 gives (50 - 10) / 2
                        ' = 20.
                        dblDeltaX = (Math.Sqrt(windowset.Width ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) - (windowset.Width - (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))) / 2
                        ' The radius scales deltaX by the diagonal over the width. Example: 20 ×
                        ' 50 / 40 = 25 becomes the overall minor radius.
                        dblRadius = dblDeltaX * Math.Sqrt((windowset.Width ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2)) / windowset.Width
                        windowset.Dimensions("Overall Frame Minor Radius").SetValueAndAnsweredBy(dblRadius, AnsweredBy.Logic)
                        windows.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Logic)
                        windows.Dimensions("Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value, AnsweredBy.Logic)
                        windows.Dimensions("Frame Minor Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Minor Radius").Value, AnsweredBy.Logic)
                        ' As in FillQuarterEllipse, except the short side takes the place of the
                        ' radius point offset in the rise used for the angle.
                        windows.Dimensions("Frame Major Radius").SetValueAndAnsweredBy(windows.Dimensions("Frame Minor Radius").Value + ((windows.Width - windows.Dimensions("Frame Minor Radius").Value) / Math.Sin(Math.Atan(((windows.Height - windows.Dimensions("Frame Short Side").Value - windows.Dimensions("Frame Minor Radius").Value) / (windows.Width - windows.Dimensions("Frame Minor Radius").Value))) * 2)), AnsweredBy.Logic)
                        windowset.Dimensions("Overall Frame Major Radius").SetValueAndAnsweredBy(windows.Dimensions("Frame Major Radius").Value, AnsweredBy.Logic)
                        windows.Dimensions("Frame Major Angle").SetValueAndAnsweredBy(Math.Atan(((windows.Height - windows.Dimensions("Frame Short Side").Value - windows.Dimensions("Frame Minor Radius").Value) / (windows.Width - windows.Dimensions("Frame Minor Radius").Value))) * 2, AnsweredBy.Logic)
                        windows.Dimensions("Frame Minor Angle").SetValueAndAnsweredBy(Math.PI / 2 - windows.Dimensions("Frame Major Angle").Value, AnsweredBy.Logic)
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills quarter-eyebrow sets whose top is an arc of a circle with the overall radius. It finds
    ''' the circle centre relative to the set, then measures each window's height and short side by
    ''' the circle equation.
    ''' </summary>
    Public Overridable Sub FillQuarterEyebrow(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[Eyebrow]>")
        ' With more than one window, the first and last windows get the eyebrow and half arched types by facing
        If windowset.Windows.Count > 1 Then
            Select Case windowset.Facing
                Case FacingTypes.Right
                    windowset.Windows(0).WindowType = WindowTypes.HalfEyebrowRectangleRight
                    windowset.Windows(windowset.Windows.Count - 1).WindowType = WindowTypes.RectangleHalfArchedTop
                Case FacingTypes.Left
                    windowset.Windows(0).WindowType = WindowTypes.RectangleHalfArchedTop
                    windowset.Windows(windowset.Windows.Count - 1).WindowType = WindowTypes.HalfEyebrowRectangleRight
            End Select
        End If

        ' Both overall width and height must be positive. Otherwise unshared mulls are flattened
        ' instead.
        If windowset.Width > 0 And windowset.Height > 0 Then
            Dim dblPhiAngle As Double
            Dim dblBetaAngle As Double

            ' Calculate phi angle, the angle between the chord and the y axis
            dblPhiAngle = Math.Atan(windowset.Width / windowset.Height)

            ' Calculate beta angle, the angle between the eye vector of circle and chord going to the top corner.
            dblBetaAngle = (Math.PI / 2) - (Math.Asin(Math.Sqrt(windowset.Width ^ 2 + windowset.Height ^ 2) / 2 / windowset.Dimensions("Overall Frame Radius").Value))
            ' The beta angle uses Asin of half the diagonal over the radius, so the overall radius
            ' must be at least half the set's diagonal. A larger ratio makes Asin return NaN and
            ' spreads NaN into every value below.
            Dim dblFrameXAxis As Double
            Dim dblFrameYAxis As Double

            ' the axes are offset by the difference of beta and phi
            dblFrameXAxis = ((windowset.Dimensions("Overall Frame Radius").Value) * (Math.Sin(dblBetaAngle - dblPhiAngle)))
            ' The Y axis is the centre's vertical offset below the set's top; subtracting the set
            ' height puts the origin at the set's top edge.
            dblFrameYAxis = (windowset.Dimensions("Overall Frame Radius").Value * (Math.Cos(dblBetaAngle - dblPhiAngle)) - windowset.Height)
            For Each wd As AWindow In windowset.Windows
                ' calc window's x origin and set the dimension
                ' calc frame x axis
                If wd.Facing = FacingTypes.Right Then
                    ' Right-facing windows measure X from the set's right edge to the window's
                    ' right edge, and left-facing ones from the left edges. The nearest edge of
                    ' each window is thus placed relative to the circle centre.
                    wd.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(dblFrameXAxis + windowset.StartX + windowset.Width - wd.StartX - wd.Width, AnsweredBy.Logic)
                Else
                    wd.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(dblFrameXAxis + wd.StartX - windowset.StartX, AnsweredBy.Logic)
                End If

                ' calc frame y axis
                wd.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(dblFrameYAxis, AnsweredBy.Logic)

                ' calc window height
                wd.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.Logic)

                ' Window height is the circle's height at the window's near edge: sqrt(R² - x²)
                ' less the centre's Y offset.
                wd.Dimensions("Frame Height").SetValueAndAnsweredBy(Math.Sqrt((wd.Dimensions("Frame Radius").Value ^ 2) - (wd.Dimensions("Frame X-Axis").Value ^ 2)) - (wd.Dimensions("Frame Y-Axis").Value), AnsweredBy.Logic)

                ' run through eyebrow/polygon logic
                Select Case wd.WindowType
                    Case WindowTypes.HalfEyebrowRectangleRight
                        ' The half eyebrow comes down to a point, so its short side is zero.
                        wd.Dimensions("Frame Short Side").SetValueAndAnsweredBy(0, AnsweredBy.Logic)
                    Case WindowTypes.RectangleHalfArchedTop
                        ' The half-arched window's short side is the circle's height at its far
                        ' edge, x + width, using the same equation as the height.
                        wd.Dimensions("Frame Short Side").SetValueAndAnsweredBy(Math.Sqrt((wd.Dimensions("Frame Radius").Value ^ 2) - ((wd.Dimensions("Frame X-Axis").Value + wd.Width) ^ 2)) - (wd.Dimensions("Frame Y-Axis").Value), AnsweredBy.Logic)
                End Select
            Next
        Else
            If Not WindowsetsShareVMulls(windowset) Then
                For Each Mull As Mull In windowset.mulls
                    Mull.Height = 0
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a quarter eyebrow whose arc starts above a vertical short side. It optionally sets the
    ''' radius from a single window's call width, validates the radius, then places the circle and
    ''' measures each window against it.
    ''' </summary>
    Public Overridable Sub FillQuarterEyebrowAboveSpringline(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[EyebrowAboveSpringline]>")
        ' The radius is derived from the call width only for a single-window set with a positive
        ' call width.
        If (windowset.Windows.Count = 1 _
                AndAlso (Not windowset.Windows(0).Dimensions("Call Width") Is Nothing) _
                AndAlso (windowset.Windows(0).Dimensions("Call Width").Value > 0)) Then
            Dim fRadius As Single = GetRadiusfromWidth(windowset, "Quarter")
            ' The radius is written only when positive and different from the current one. This
            ' keeps DimensionChangeLogic from running again when nothing changed.
            If (fRadius > 0) And (Not (fRadius = windowset.Dimensions("Overall Frame Radius").Value)) Then
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(fRadius, AnsweredBy.Logic)
                ' The changed radius is passed as both arguments so the set's own change handling
                ' propagates it before the geometry below reads it.
                windowset.DimensionChangeLogic(windowset.Dimensions("Overall Frame Radius"), windowset.Dimensions("Overall Frame Radius"))
            End If
        End If

        ' Validation runs on every call, after any radius update and before the radius is used.
        ValidateRadiusQuarterEyebrowAboveSpringline(windowset)

        ' Here a short side of zero is accepted, which reduces the shape to a plain quarter
        ' eyebrow; only a negative value falls through to the mull reset.
        If windowset.Width > 0 AndAlso windowset.Height > 0 AndAlso (Not windowset.Dimensions("Overall Frame Short Side") Is Nothing) _
            AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= 0 Then
            Dim dblPhiAngle As Double
            Dim dblBetaAngle As Double
            Dim dblFrameXAxis As Double
            Dim dblFrameYAxis As Double
            Dim dblTempXAxis As Double
            Dim dblTempYAxis As Double

            ' As in FillQuarterEyebrow, but with the rise above the short side in place of the
            ' full height, so the arc spans only the part above the springline.
            dblPhiAngle = Math.Atan(windowset.Width / (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))
            dblBetaAngle = Math.PI / 2 - (Math.Asin(Math.Sqrt(windowset.Width ^ 2 + (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / 2 / windowset.Dimensions("Overall Frame Radius").Value))
            ' The centre coordinates are rounded to 10 decimals so tiny floating error does not
            ' push the square-root arguments below zero at the arc's end.
            dblFrameXAxis = Math.Round(windowset.Dimensions("Overall Frame Radius").Value * Math.Sin(dblBetaAngle - dblPhiAngle), 10)
            dblFrameYAxis = Math.Round((windowset.Dimensions("Overall Frame Radius").Value * Math.Cos(dblBetaAngle - dblPhiAngle) - windowset.Height), 10)

            For Each wd As AWindow In windowset.Windows
                If wd.Facing = FacingTypes.Right Then
                    ' Same edge rule as FillQuarterEyebrow. The X offset is kept in a local so the
                    ' height and short-side formulas reuse it directly.
                    dblTempXAxis = dblFrameXAxis + windowset.StartX + windowset.Width - wd.StartX - wd.Width
                    wd.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(dblTempXAxis, AnsweredBy.Logic)
                Else
                    dblTempXAxis = dblFrameXAxis + wd.StartX - windowset.StartX
                    wd.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(dblTempXAxis, AnsweredBy.Logic)
                End If

                dblTempYAxis = dblFrameYAxis
                wd.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(dblFrameYAxis, AnsweredBy.Logic)
                wd.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.Logic)
                ' The height is the circle's height at the window's near edge.
                wd.Dimensions("Frame Height").SetValueAndAnsweredBy(Math.Sqrt((wd.Dimensions("Frame Radius").Value ^ 2) - (dblTempXAxis ^ 2)) - (dblTempYAxis), AnsweredBy.Logic)
                ' The short side is taken at the far edge, x + width. It is always recomputed
                ' here, unlike the quarter eyebrow where one window type gets zero.
                wd.Dimensions("Frame Short Side").SetValueAndAnsweredBy(Math.Sqrt((wd.Dimensions("Frame Radius").Value ^ 2) - ((dblTempXAxis + wd.Width) ^ 2)) - (dblTempYAxis), AnsweredBy.Logic)
            Next
            ' Short sides are cleaned only after all windows are filled, matching the order in
            ' FillPentagon.
            CleanShortSideAfterFill(windowset)
        Else
            If Not WindowsetsShareVMulls(windowset) Then
                For Each Mull As Mull In windowset.mulls
                    Mull.Height = 0
                Next
            End If
        End If
    End Sub
#End Region

End Class
