' Computes derived frame dimensions for each window, and the height and arc shape of each mull, in
' geometrically shaped windowsets: quarter rounds, right and clipped triangles, trapezoids,
' octagons, truncated hips and eyebrows. Each Fill method logs its entry and checks that the
' windowset has a positive size. It then walks windowset.Windows and writes values into named
' Dimensions through SetValueAndAnsweredBy with AnsweredBy.System, using the windowset's StartX,
' Width and Height and each window's StartX and Width. Later dimensions in an iteration often read
' values written earlier in that same iteration, so the order of the set calls matters. When the
' size check fails, most Fill methods set every mull height to zero unless WindowsetsShareVMulls
' reports shared vertical mulls. The two eyebrow mull methods build a Mull.Radius arc centred on
' the windowset's horizontal middle and hand it to each mull's SetShape.
Imports WeltaRia.CommonLibrary
Imports System.Math

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Virtual Methods"

#Region "Fill Windows Methods"

    ''' <summary>
    ''' Treats the windowset as a quarter circle whose radius equals its width. Each window's height
    ''' is the arc height over the window's inner edge, from the circle equation height = Sqrt(R² −
    ''' x²) − y, with y fixed at 0 here.
    ''' </summary>
    Public Overridable Sub FillQuarterRound(ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage( _
            "<BeforeWindowsetFillWindows -> GeometricFillWindows[QuarterRound]>")

        'Lock the overall radius to the width so it may be recalculated on
        'width modifications
        windowset.Dimensions("Overall Frame Height").Locked = True

        'If the windowset is a standard quarter round, then we must identify the correct head angle
        Select Case windowset.Facing

            Case FacingTypes.Left
                ' The end windows are retyped only when there are two or more windows, so a single
                ' window keeps whatever type it already had. Left facing puts QuarterRoundRight
                ' first and QuarterRoundLeft last, and right facing reverses this.
                If windowset.Windows.Count > 1 Then
                    windowset.Windows(0).WindowType = WindowTypes.QuarterRoundRight
                    windowset.Windows(windowset.Windows.Count - 1).WindowType = WindowTypes.QuarterRoundLeft
                End If

            Case FacingTypes.Right
                If windowset.Windows.Count > 1 Then
                    windowset.Windows(0).WindowType = WindowTypes.QuarterRoundLeft
                    windowset.Windows(windowset.Windows.Count - 1).WindowType = WindowTypes.QuarterRoundRight
                End If

        End Select

        ' A quarter circle of radius W rises exactly W, so a width of 48 gives an overall height
        ' and radius of 48. The check keeps a zero width from being copied into either dimension.
        If windowset.Width > 0 Then
            windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy( _
                windowset.Width, AnsweredBy.System)

            windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy( _
                windowset.Width, AnsweredBy.System)
        End If

        ' only fill shape if width and height are greater than given minimums
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each window As AWindow In windowset.Windows

                Select Case window.WindowType
                    Case WindowTypes.HalfCircle

                        window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                            window.Width, AnsweredBy.System)

                        window.Dimensions("Frame Radius").SetValueAndAnsweredBy( _
                            window.Width, AnsweredBy.System)

                    ' X-Axis is the windowset width less the window width, regardless of StartX.
                    ' For W = 48 and a window width of 24, x = 24, so height = Sqrt(2304 − 576) ≈
                    ' 41.57.
                    Case WindowTypes.QuarterRoundRight

                        window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy( _
                            windowset.Width - window.Width, AnsweredBy.System)
                        window.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(0, AnsweredBy.System)

                        window.Dimensions("Frame Radius").SetValueAndAnsweredBy( _
                            windowset.Width, AnsweredBy.System)

                        ' Reads back the Radius, X-Axis and Y-Axis values set just above, so those
                        ' three calls must stay before this one.
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(CSng( _
                            Sqrt(Pow(CDbl(window.Dimensions("Frame Radius").Value), 2) - _
                            Pow(CDbl(window.Dimensions("Frame X-Axis").Value), 2)) - _
                            window.Dimensions("Frame Y-Axis").Value), AnsweredBy.System)

                    Case WindowTypes.QuarterRoundLeft

                        ' X-Axis is the distance from the windowset edge where the arc peaks to
                        ' the window's near side. Left facing measures from the window's right
                        ' edge to the windowset's right edge; otherwise it measures from the
                        ' windowset's left edge to the window's left edge.
                        If windowset.Facing = FacingTypes.Left Then
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy( _
                                windowset.StartX + windowset.Width - _
                                window.StartX - window.Width, AnsweredBy.System)
                        Else
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy( _
                                window.StartX - windowset.StartX, AnsweredBy.System)
                        End If
                        window.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(0, AnsweredBy.System)

                        window.Dimensions("Frame Radius").SetValueAndAnsweredBy( _
                            windowset.Width, AnsweredBy.System)

                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(CSng( _
                            Sqrt(Pow(CDbl(window.Dimensions("Frame Radius").Value), 2) - _
                            Pow(CDbl(window.Dimensions("Frame X-Axis").Value), 2)) - _
                            window.Dimensions("Frame Y-Axis").Value), AnsweredBy.System)

                        ' The short side is the arc height at the window's far edge, x + width.
                        ' For a windowset at StartX 0 with W 48, and a window at StartX 24 with
                        ' width 24, x + width = 48, so the short side is Sqrt(2304 − 2304) = 0. If
                        ' x + width exceeds the radius, Sqrt returns NaN.
                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(CSng( _
                            Sqrt(Pow(CDbl(window.Dimensions("Frame Radius").Value), 2) - _
                            Pow(CDbl((window.Dimensions("Frame X-Axis").Value + _
                            window.Width)), 2)) - window.Dimensions("Frame Y-Axis").Value), _
                            AnsweredBy.System)

                End Select
            Next
        ElseIf Not WindowsetsShareVMulls(windowset) Then
            ' With no usable size, every mull in this windowset is flattened unless vertical mulls
            ' are shared with another windowset.
            For Each mull As Mull In windowset.mulls
                mull.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Like FillQuarterRound, but the arc sits on a straight leg below the springline. Only the
    ''' radius is tied to the width, and each quarter-round window is raised by the overall short
    ''' side.
    ''' </summary>
    Public Overridable Sub FillQuarterRoundAboveSpringline( _
    ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> " & _
            "GeometricFillWindows[QuarterRoundAboveSpringline]>")

        If windowset.Width > 0 Then

            windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy( _
                windowset.Width, AnsweredBy.System)
        End If

        ' only fill shape if width and height are greater than given minimums
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each window As AWindow In windowset.Windows
                Select Case window.WindowType
                    ' Height takes the full windowset height. The radius is the window width less
                    ' the radius point offset, so a width of 30 with offset 6 gives 24. The short
                    ' side is the window height less that radius, so 60 − 24 = 36.
                    Case WindowTypes.BowRight
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                            windowset.Height, AnsweredBy.System)

                        window.Dimensions("Frame Radius").SetValueAndAnsweredBy( _
                            window.Width - window.Dimensions("Frame Radius Point Offset").Value, _
                            AnsweredBy.System)
                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(window.Height - window.Dimensions("Frame Radius").Value, AnsweredBy.System)

                    Case WindowTypes.QuarterRoundLeft

                        If windowset.Facing = FacingTypes.Left Then
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy( _
                                windowset.StartX + windowset.Width - _
                                window.StartX - window.Width, AnsweredBy.System)
                        Else
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy( _
                                window.StartX - windowset.StartX, AnsweredBy.System)
                        End If
                        ' A negative Y-Axis makes the subtraction in the height formula add the
                        ' straight leg. With R = 48, x = 24 and an overall short side of 12, the
                        ' height is 41.57 + 12 = 53.57.
                        window.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy( _
                            -windowset.Dimensions("Overall Frame Short Side").Value, _
                            AnsweredBy.System)

                        window.Dimensions("Frame Radius").SetValueAndAnsweredBy( _
                            windowset.Width, AnsweredBy.System)

                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(CSng( _
                            Sqrt(Pow(CDbl(window.Dimensions("Frame Radius").Value), 2) - _
                            Pow(CDbl(window.Dimensions("Frame X-Axis").Value), 2)) - _
                            window.Dimensions("Frame Y-Axis").Value), AnsweredBy.System)


                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(CSng( _
                            Sqrt(Pow(CDbl(window.Dimensions("Frame Radius").Value), 2) - _
                            Pow(CDbl((window.Dimensions("Frame X-Axis").Value + _
                            window.Width)), 2)) - window.Dimensions("Frame Y-Axis").Value), _
                            AnsweredBy.System)

                End Select
            Next
        ElseIf Not WindowsetsShareVMulls(windowset) Then
            For Each mull As Mull In windowset.mulls
                mull.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Heights rise linearly along Slope = Height / Width from the low point to the high end. The
    ''' window at the low point becomes a half triangle, and the window at the high end takes the
    ''' full overall height.
    ''' </summary>
    Public Overridable Sub FillRightTriangle(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage( _
            "<BeforeWindowsetFillWindows -> GeometricFillWindows[RightTriangle]>")

        'Perform this only if the windowset has sufficient width and height
        If windowset.Width > 0 And windowset.Height > 0 Then

            'Calculate the slope of the windowset
            Dim Slope As Single = windowset.Height / windowset.Width

            ' Frame Head Length below scales the window width by hypotenuse / width. For W = 60
            ' and H = 45 the hypotenuse is 75, so a window 20 wide gets 25.
            For Each window As AWindow In windowset.Windows
                window.Facing = windowset.Facing

                'Set our window shape to either rake or a normal window depending
                'on it's position in the windowset
                If windowset.Facing = FacingTypes.Left Then
                    ' Left-facing heights grow to the right, so the first window sits at the
                    ' point. For right facing the point is at the last window.
                    If window Is windowset.Windows(0) Then
                        window.Shape = WindowTypes.HalfTriangle
                    Else
                        window.Shape = WindowTypes.Normal
                    End If
                Else
                    If window Is windowset.Windows(windowset.Windows.Count - 1) Then
                        window.Shape = WindowTypes.HalfTriangle
                    Else
                        window.Shape = WindowTypes.Normal
                    End If
                End If

                'Set the head length
                window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(CSng( _
                    window.Width * Sqrt(Pow(CDbl(windowset.Width), 2) + Pow(CDbl _
                    (windowset.Height), 2)) / windowset.Width), AnsweredBy.System)

                'Set the height of the window depending on the facing and
                'position of the window in the facing
                If windowset.Facing = FacingTypes.Left Then
                    ' Left facing takes the height at the window's right edge, measured from the
                    ' windowset's left edge. With StartX 0, W 60, H 45 the slope is 0.75, so a
                    ' window at 20 with width 20 gives (20 + 20 − 0) × 0.75 = 30.
                    window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                        (window.StartX + window.Width - windowset.StartX) * Slope, _
                        AnsweredBy.System)
                Else
                    ' Right facing mirrors this, measuring from the window's left edge to the
                    ' windowset's right edge: (0 + 60 − 20) × 0.75 = 30.
                    window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                        (windowset.StartX + windowset.Width - window.StartX) * Slope, _
                        AnsweredBy.System)
                End If
                Select Case windowset.Facing
                    Case FacingTypes.Left
                        ' The window at the high end copies the overall frame height, overwriting
                        ' the slope-based value just set.
                        If window Is windowset.Windows(windowset.Windows.Count - 1) Then
                            window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                            windowset.Dimensions("Overall Frame Height").Value, AnsweredBy.System)
                        End If
                    Case FacingTypes.Right
                        If window Is windowset.Windows(0) Then
                            window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                            windowset.Dimensions("Overall Frame Height").Value, AnsweredBy.System)
                        End If
                End Select

                'Set the window pitch angle
                window.Dimensions("Frame Pitch Angle").Value = CSng(Atan(CDbl(Slope)))

                'Set the window short side
                If window.WindowType = WindowTypes.Normal Then
                    ' The short side is the height at the window's low edge: 30 − 20 × 0.75 = 15
                    ' in the example above. Any other window type gets 0.
                    window.Dimensions("Frame Short Side").SetValueAndAnsweredBy( _
                        window.Height - window.Width * Slope, AnsweredBy.System)
                Else
                    window.Dimensions("Frame Short Side").SetValueAndAnsweredBy( _
                        0, AnsweredBy.System)
                End If
            Next
        ElseIf Not WindowsetsShareVMulls(windowset) Then
            For Each mull As Mull In windowset.mulls
                mull.Height = 0
            Next
        End If
    End Sub

    'This method is used to fill windows for both trapezoid 
    'and pitched trapezoid windowsets
    Public Overridable Sub FillTrapezoid(ByVal windowset As AWindowset)
        ' The slope is the rise over the sloped part divided by the overall width. Height 50,
        ' short side 20 and width 60 give a slope of 0.5. All three overall dimensions must be
        ' positive, which also keeps the division off zero.
        StatusLogging.WriteSimpleLogMessage( _
            "<BeforeWindowsetFillWindows -> GeometricFillWindows[Trapezoid]>")

        'Perform this only if the windowset has sufficient width and height
        If windowset.Dimensions("Overall Frame Width").Value > 0 And _
           windowset.Dimensions("Overall Frame Height").Value > 0 And _
           windowset.Dimensions("Overall Frame Short Side").Value > 0 Then

            'Find the slope of the windowset
            Dim Slope As Single = (windowset.Dimensions("Overall Frame Height").Value _
            - windowset.Dimensions("Overall Frame Short Side").Value) _
            / windowset.Dimensions("Overall Frame Width").Value

            Dim ShortSide As Single = _
              windowset.Dimensions("Overall Frame Short Side").Value

            For Each window As AWindow In windowset.Windows

                'Calculate the short side position
                If windowset.Facing = FacingTypes.Left Then
                    ' Left facing raises the short side by the window's offset from the
                    ' windowset's left edge, so a window 20 in gets 20 + 20 × 0.5 = 30. Its height
                    ' then adds width × slope, so a width of 20 gives 40. The head length and
                    ' pitch angle that follow read these two values.
                    window.Dimensions("Frame Short Side").SetValueAndAnsweredBy( _
                        ShortSide + (window.StartX - windowset.StartX) * Slope, _
                        AnsweredBy.System)
                Else
                    ' Right facing measures the offset from the window's right edge to the
                    ' windowset's right edge, so the short side grows toward the left.
                    window.Dimensions("Frame Short Side").SetValueAndAnsweredBy( _
                        ShortSide + _
                        (windowset.StartX + windowset.Width - window.StartX - _
                         window.Width) * Slope, AnsweredBy.System)
                End If

                'Set the height of the window
                window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                    window.Dimensions("Frame Short Side").Value + window.Width * Slope, _
                    AnsweredBy.System)

                'Set the window head length
                window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(CSng( _
                     Sqrt(Pow(CDbl(window.Height - window.Dimensions("Frame Short Side").Value), 2) + _
                     Pow(CDbl(window.Width), 2))), AnsweredBy.System)

                'Set the pich angle of the window
                window.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy( _
                Atan(Slope), AnsweredBy.System)
            Next

            'Clean up any windows sides based on window impost positions
            CleanShortSideAfterFill(windowset)

        ElseIf Not WindowsetsShareVMulls(windowset) Then
            ' Below the size threshold, mull heights are cleared unless vertical mulls are shared.
            For Each mull As Mull In windowset.mulls
                mull.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each window is given the full windowset width and height. Unlike the other Fill methods,
    ''' nothing is done to the mulls when the size check fails.
    ''' </summary>
    Public Overridable Sub FillOctagon(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage( _
            "<BeforeWindowsetFillWindows -> GeometricFillWindows[Octagon]>")
        ' only fill shape if width and height are greater than given minimums
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each window As AWindow In windowset.Windows
                window.Dimensions("Frame Width").SetValueAndAnsweredBy( _
                    windowset.Width, AnsweredBy.System)
                window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                    windowset.Height, AnsweredBy.System)
            Next
        End If
    End Sub

    ''' <summary>
    ''' A right triangle whose point is clipped by a flat head of length Head Length. Windows are
    ''' typed by where they fall relative to the corner between the slope and the flat head, and are
    ''' then sized by that type.
    ''' </summary>
    Public Overridable Sub FillClippedRightTriangle(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage( _
            "<BeforeWindowsetFillWindows -> GeometricFillWindows[ClippedRightTriangle]>")

        Dim windowHeight As Single
        Dim myMull As Mull
        Dim window As AWindow
        ' Rise over run of the sloped portion only. Height 40, width 60 and head length 20 give 40
        ' / 40 = 1.
        Dim slope As Single = windowset.Dimensions("Overall Frame Height").Value / _
        (windowset.Dimensions("Overall Frame Width").Value - _
        windowset.Dimensions("Overall Frame Head Length").Value)
        Dim xTriangle As Single


        'Perform this only if the windowset has sufficient width and heiggt
        If windowset.Dimensions("Overall Frame Width").Value > 0 And _
           windowset.Dimensions("Overall Frame Height").Value > 0 And _
           windowset.Dimensions("Overall Frame Head Length").Value > 0 Then

            For Each window In windowset.Windows

                'Window Types

                'Set the window type
                If windowset.Facing = FacingTypes.Left Then
                    ' Left facing puts the flat head on the right, with the corner at StartX + W −
                    ' head. With StartX 0, W 60 and head 20 the corner is at 40. A window spanning
                    ' 30–50 straddles it and becomes TriangularHead, a window spanning 0–30
                    ' becomes Normal, and a window starting at 40 becomes Rectangle.
                    If window.StartX < _
                        windowset.StartX + windowset.Width - _
                         windowset.Dimensions("Overall Frame Head Length").Value Then
                        If window.StartX + window.Width > windowset.StartX + windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value Then
                            window.WindowType = WindowTypes.TriangularHead
                        Else
                            window.WindowType = WindowTypes.Normal
                        End If
                    Else
                        window.WindowType = WindowTypes.Rectangle
                    End If
                Else
                    ' Right facing mirrors this, with the corner at StartX + head and the flat
                    ' head on the left.
                    If window.StartX + window.Width > _
                        windowset.StartX + windowset.Dimensions("Overall Frame Head Length").Value Then
                        If window.StartX < windowset.StartX + windowset.Dimensions("Overall Frame Head Length").Value Then
                            window.WindowType = WindowTypes.TriangularHead
                        Else
                            window.WindowType = WindowTypes.Normal
                        End If
                    Else
                        window.WindowType = WindowTypes.Rectangle
                    End If
                End If

                'Window Dimensions

                'Find the triangular head position
                xTriangle = slope * (windowset.Width - _
                windowset.Dimensions("Overall Frame Head Length").Value)

                'Set the window dimensions based on types
                'If a window is triangular
                Select Case window.WindowType

                    ' xTriangle, computed above as slope × (W − head), is 1 × 40 = 40 in the
                    ' running example. For the window spanning 30–50, the head length is 20 − (60
                    ' − 50) = 10, the part of the window under the flat head. The pitched head
                    ' length is Sqrt(40² + (20 − 10)²) ≈ 41.23, and the pitch angle is Atan(40 /
                    ' 40) ≈ 0.785 rad.
                    Case WindowTypes.TriangularHead

                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value, AnsweredBy.System)
                        If windowset.Facing = FacingTypes.Left Then
                            window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Head Length").Value - (windowset.StartX + windowset.Width - _
                        window.StartX - window.Width), AnsweredBy.System)
                        Else
                            window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Head Length").Value - (window.StartX - _
                            windowset.StartX), AnsweredBy.System)
                        End If

                        window.Dimensions("Frame Pitched Head Length").SetValueAndAnsweredBy(CSng( _
                        Sqrt(Pow(CDbl(xTriangle), 2) + Pow(CDbl(window.Width - _
                        window.Dimensions("Frame Head Length").Value), 2))), AnsweredBy.System)

                        window.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy(CSng( _
                        Atan(CDbl(xTriangle / (windowset.Dimensions("Overall Frame Width").Value - _
                        windowset.Dimensions("Overall Frame Head Length").Value)))), AnsweredBy.System)

                        'If a window is rectangular
                    Case WindowTypes.Rectangle
                        ' A window lying wholly under the flat head gets the full windowset
                        ' height.
                        window.Height = windowset.Height

                        'If a window is trapezoidal
                    Case WindowTypes.Normal
                        windowHeight = windowset.Dimensions("Overall Frame Short Side").Value

                        ' Frame Short Side is read as already stored, because this method never
                        ' sets it. The height is that value plus width × slope.
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy( _
                        window.Dimensions("Frame Short Side").Value + window.Width * slope, _
                        AnsweredBy.System)

                        window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(CSng( _
                          Sqrt(Pow(CDbl(window.Height - _
                          window.Dimensions("Frame Short Side").Value), 2) + _
                          Pow(CDbl(window.Width), 2))), AnsweredBy.System)

                        window.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy( _
                        Atan(slope), AnsweredBy.System)
                End Select

            Next

        ElseIf Not WindowsetsShareVMulls(windowset) Then
            For Each myMull In windowset.mulls
                myMull.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the overall head length into Frame Head Length of each TruncatedHipRight window. The
    ''' copy happens only when the overall height, width and head-length lookups and the window's
    ''' own lookup all return a dimension rather than Nothing.
    ''' </summary>
    Public Overridable Sub FillTruncatedHip(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage( _
            "<BeforeWindowsetFillWindows -> GeometricFillWindows[TruncatedHip]>")

        Dim myWindow As AWindow = Nothing
        Dim overallFrameHeight As Dimension = Nothing
        Dim overallFrameWidth As Dimension = Nothing
        Dim overallFrameTruncatedHeadLength As Dimension = Nothing

        overallFrameHeight = windowset.Dimensions("Overall Frame Height")
        overallFrameWidth = windowset.Dimensions("Overall Frame Width")
        overallFrameTruncatedHeadLength = windowset.Dimensions("Overall Frame Head Length")


        If Not overallFrameHeight Is Nothing AndAlso _
        Not overallFrameWidth Is Nothing AndAlso _
        Not overallFrameTruncatedHeadLength Is Nothing Then
            For Each myWindow In windowset.Windows
                Select Case myWindow.WindowType
                    Case WindowTypes.TruncatedHipRight
                        If Not myWindow.Dimensions("Frame Head Length") Is Nothing Then
                            myWindow.Dimensions("Frame Head Length").SetValueAndAnsweredBy( _
                                 overallFrameTruncatedHeadLength.Value, AnsweredBy.System)
                        End If

                End Select

            Next
        End If

    End Sub

    ''' <summary>
    ''' Shapes each mull as an arc of a circle with the overall frame radius. This variant also
    ''' requires a positive overall short side.
    ''' </summary>
    Public Overridable Sub MullShapingEyebrowAboveSpringline( _
    ByVal Windowset As AWindowset)

        If Windowset.Width > 0 And Windowset.Height > 0 And Windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
            'If the windowset and at least one mull in the windowset has vmulls,
            'then check each mull in the windowset for more vmulls
            For Each mull As Mull In Windowset.mulls

                'Initialize three new radii for the mull
                Dim r As New Mull.Radius

                ' The centre sits at the windowset's horizontal middle. YCenter = StartY − (R − H)
                ' puts the circle's top, YCenter + R, at StartY + H, the top of the windowset.
                r.XCenter = Windowset.StartX + Windowset.Width / 2

                r.MullRadius = Windowset.Dimensions("Overall Frame Radius").Value

                r.YCenter = Windowset.StartY - (r.MullRadius - Windowset.Height)

                Dim StartAngle As Double
                Dim EndAngle As Double
                Dim StartY As Single

                'Find the three radii depending on whether the mull is a middle left 
                'or right vmull
                Select Case GetMullShapingPosition(mull, Windowset)

                    ' A middle mull spans the peak, so its height is R + YCenter − StartY, which
                    ' equals the full windowset height. Both angles use PI − Acos(dx / R) of the
                    ' mull's edge offsets. Each offset must lie within ±R, or Acos returns NaN.
                    Case MullShapingPosition.Middle
                        StartAngle = PI - Acos((Windowset.StartX + Windowset.Width / _
                           2 - mull.StartX - mull.Width) / r.MullRadius)
                        EndAngle = PI - Acos((Windowset.StartX + Windowset.Width / 2 - _
                           mull.StartX) / r.MullRadius)
                        StartY = r.MullRadius + r.YCenter - Windowset.StartY

                    ' A left mull takes its height at its right edge, the edge nearer the centre.
                    ' With StartX 0, W 100, R 60 and H 40, a mull at 20 with width 4 has dx = 26,
                    ' so its height is Sqrt(3600 − 676) − 20 ≈ 34.07.
                    Case MullShapingPosition.Left
                        StartAngle = PI - Acos((Windowset.StartX + Windowset.Width / _
                          2 - mull.StartX - mull.Width) / r.MullRadius)
                        EndAngle = PI - Acos((Windowset.StartX + Windowset.Width / 2 - _
                          mull.StartX) / r.MullRadius)
                        StartY = CSng(Sqrt(Pow(CDbl(r.MullRadius), 2) - Pow(CDbl( _
                            Windowset.StartX + Windowset.Width / 2 - mull.StartX - _
                            mull.Width), 2)) - (r.MullRadius - Windowset.Height))
                    ' A right mull lies past the centre, so Acos is used without the PI offset,
                    ' and its height is taken at its left edge, the one nearer the centre.
                    Case MullShapingPosition.Right
                        StartAngle = Acos((mull.StartX + mull.Width - Windowset.StartX - _
                           Windowset.Width / 2) / r.MullRadius)
                        EndAngle = Acos((mull.StartX - Windowset.StartX - Windowset.Width / _
                           2) / r.MullRadius)

                        StartY = CSng(Sqrt(Pow(CDbl(r.MullRadius), 2) - Pow(CDbl( _
                            mull.StartX - Windowset.StartX - Windowset.Width / 2), 2)) - _
                            (r.MullRadius - Windowset.Height))

                End Select

                r.StartAngle = CSng(StartAngle)
                ' EndAngle is stored as the sweep from the start angle, not as an absolute angle.
                ' For the left mull above, the start is PI − Acos(26/60) ≈ 2.019 and the end is PI
                ' − Acos(30/60) ≈ 2.094, so the sweep is ≈ 0.075.
                r.EndAngle = CSng(EndAngle - StartAngle)

                Dim MullHt As Single

                ' With shared vertical mulls, the mull starts below this windowset. Adding StartY
                ' − mull.StartY extends its height from its own start up to the arc.
                If WindowsetsShareVMulls(Windowset) Then
                    MullHt = Windowset.StartY - mull.StartY
                    mull.Height = StartY + MullHt
                Else
                    mull.Height = StartY
                End If

                'Make the shape
                mull.SetShape(r)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the same per-mull arc as MullShapingEyebrowAboveSpringline. The only difference is
    ''' that the overall short side is not checked.
    ''' </summary>
    Public Overridable Sub MullShapingEyebrow( _
    ByVal Windowset As AWindowset)

        If Windowset.Width > 0 And Windowset.Height > 0 Then
            'If the windowset and at least one mull in the windowset has vmulls,
            'then check each mull in the windowset for more vmulls
            For Each mull As Mull In Windowset.mulls

                'Initialize three new radii for the mull
                Dim r As New Mull.Radius

                r.XCenter = Windowset.StartX + Windowset.Width / 2
                ' The radius comes from Overall Frame Radius as stored. If it is smaller than half
                ' the width, the Acos calls below receive ratios beyond ±1.
                r.MullRadius = Windowset.Dimensions("Overall Frame Radius").Value

                r.YCenter = Windowset.StartY - (r.MullRadius - Windowset.Height)

                Dim StartAngle As Double
                Dim EndAngle As Double
                Dim StartY As Single

                'Find the three radii depending on whether the mull is a middle left 
                'or right vmull
                Select Case GetMullShapingPosition(mull, Windowset)

                    Case MullShapingPosition.Middle
                        StartAngle = PI - Acos((Windowset.StartX + Windowset.Width / _
                           2 - mull.StartX - mull.Width) / r.MullRadius)
                        EndAngle = PI - Acos((Windowset.StartX + Windowset.Width / 2 - _
                           mull.StartX) / r.MullRadius)
                        ' Reduces to the windowset height because YCenter was placed at StartY −
                        ' (R − H).
                        StartY = r.MullRadius + r.YCenter - Windowset.StartY

                    Case MullShapingPosition.Left
                        StartAngle = PI - Acos((Windowset.StartX + Windowset.Width / _
                          2 - mull.StartX - mull.Width) / r.MullRadius)
                        EndAngle = PI - Acos((Windowset.StartX + Windowset.Width / 2 - _
                          mull.StartX) / r.MullRadius)
                        StartY = CSng(Sqrt(Pow(CDbl(r.MullRadius), 2) - Pow(CDbl( _
                            Windowset.StartX + Windowset.Width / 2 - mull.StartX - _
                            mull.Width), 2)) - (r.MullRadius - Windowset.Height))
                    Case MullShapingPosition.Right
                        StartAngle = Acos((mull.StartX + mull.Width - Windowset.StartX - _
                           Windowset.Width / 2) / r.MullRadius)
                        EndAngle = Acos((mull.StartX - Windowset.StartX - Windowset.Width / _
                           2) / r.MullRadius)

                        StartY = CSng(Sqrt(Pow(CDbl(r.MullRadius), 2) - Pow(CDbl( _
                            mull.StartX - Windowset.StartX - Windowset.Width / 2), 2)) - _
                            (r.MullRadius - Windowset.Height))

                End Select

                r.StartAngle = CSng(StartAngle)
                ' This is a sweep, not an end angle. SetShape receives start and sweep.
                r.EndAngle = CSng(EndAngle - StartAngle)

                Dim MullHt As Single

                ' This adds the same offset as in the springline variant, so a mull that starts
                ' lower still reaches the arc.
                If WindowsetsShareVMulls(Windowset) Then
                    MullHt = Windowset.StartY - mull.StartY
                    mull.Height = StartY + MullHt
                Else
                    mull.Height = StartY
                End If

                'Make the shape
                mull.SetShape(r)
            Next

        End If
    End Sub

#End Region

#End Region

End Class
