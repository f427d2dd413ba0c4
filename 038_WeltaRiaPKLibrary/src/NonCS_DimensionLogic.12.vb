Imports ZALDETIA.CommonLibrary.GeneralMath
Imports ZALDETIA.SharedLibrary.MathHelpers

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Geometric Fill Windows"

    ''' <summary>
    ''' Copies the overall clip-corner dimensions onto each DoubleClipCorner window and derives its
    ''' sloped side and pitch angle. Other window types are untouched.
    ''' </summary>
    Public Overridable Sub FillDoubleClipCorner(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[DoubleClipCorner]>")
        Dim shortside As Single
        Dim pitch As Single

        ' All four overall dimensions must be positive, or no window is filled.
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 And windowset.Dimensions("Overall Frame Head Length").Value > 0 Then
            pitch = (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value)

            'First loop thru the windows and set the typical dimensions. The popup should have already given us the overall width and height but those are getting set by the geometry settings in case we change the way the overall dimension is picked up in the future
            For Each window As AWindow In windowset.Windows
                ' Vertical rise of the clipped corner, the overall height less the short side. It
                ' is the same for every window.
                shortside = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value
                Select Case window.WindowType
                    Case WindowTypes.DoubleClipCorner
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value, AnsweredBy.IgnoredDependency)
                        ' The window's change logic runs after the short side is set but before
                        ' the head length, so it sees the new short side together with the
                        ' previous head length.
                        window.DimensionChangeLogic(window.Dimensions("Frame Short Side"), window.Dimensions("Frame Short Side"))
                        window.Dimensions("Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Head Length").Value, AnsweredBy.IgnoredDependency)
                        ' Sloped side as the hypotenuse of the rise and half the horizontal run,
                        ' using this window's own width and height. Width 60, head 20, height 50
                        ' and short side 20 give sqrt(30² + 20²) ≈ 36.06.
                        window.Dimensions("Frame Pitched Head Length").SetValueAndAnsweredBy((Math.Sqrt(Math.Pow(window.Height - window.Dimensions("Frame Short Side").Value, 2) + Math.Pow((window.Width - window.Dimensions("Frame Head Length").Value) / 2, 2))), AnsweredBy.IgnoredDependency)
                        ' Pitch angle in radians from the overall rise and half the set's run.
                        ' With the same numbers atan(30 / 20) ≈ 0.98 rad.
                        window.Dimensions("Frame Pitch Angle").SetValueAndAnsweredBy(Math.Atan(shortside / ((windowset.Width - windowset.Dimensions("Overall Frame Head Length").Value) / 2)), AnsweredBy.IgnoredDependency)
                End Select
            Next
        End If

    End Sub

    Public Overridable Sub FillEllipse(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[Ellipse]>")
        FillEllipseShared(windowset, False)
    End Sub

    Public Overridable Sub FillEllipseAboveSpringline(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[EllipseAboveSpringline]>")
        FillEllipseShared(windowset, True)
    End Sub

    ''' <summary>
    ''' Shared fill for both ellipse styles. aboveSpringline selects which window types are filled
    ''' and whether the overall short side is used.
    ''' </summary>
    Private Sub FillEllipseShared(ByVal windowset As AWindowset, ByVal aboveSpringline As Boolean)
        Dim shortside As Single = windowset.Dimensions.GetDimensionValue("Overall Frame Short Side", 0S)
        ' Both modes need a positive width and height, and above the springline a positive short
        ' side as well. Otherwise nothing is filled and the mull heights may be zeroed below.
        If windowset.Width > 0S AndAlso windowset.Height > 0S AndAlso (Not aboveSpringline OrElse shortside > 0S) Then
            Dim ellipseCalc As EllipseCalculator
            Dim baseHeight As Single
            If aboveSpringline Then
                baseHeight = 0S
            Else
                ' A full ellipse ignores any short side. Its base is lifted only by the last
                ' window's Frame Radius Point Offset, and a negative or missing offset counts as
                ' zero.
                shortside = 0S
                baseHeight = windowset.Windows(windowset.Windows.Count - 1).Dimensions.GetDimensionValue("Frame Radius Point Offset", 0S)
                If baseHeight < 0S Then baseHeight = 0S
            End If
            ' For example, height 40 with a short side of 10 and no offset gives a base Y of 30.
            Dim frameBaseY As Single = windowset.Height - shortside - baseHeight
            Dim frameCenterX As Single = windowset.Width / 2
            Dim minorRadius As Single = windowset.Dimensions.GetDimensionValue("Overall Frame Minor Radius", 0S)
            ellipseCalc = New EllipseCalculator(frameCenterX, frameBaseY, minorRadius, True)

            ' The calculator's results replace the overall minor radius read in above, and its
            ' Y-axis radius is stored as the major radius.
            windowset.Dimensions.SetDimensionValue("Overall Frame Major Radius", CSng(ellipseCalc.YAxisRadius), AnsweredBy.IgnoredDependency)
            windowset.Dimensions.SetDimensionValue("Overall Frame Minor Radius", CSng(ellipseCalc.XAxisRadius), AnsweredBy.IgnoredDependency)

            ' Each case acts only in its own mode, so a window whose type does not match this pass
            ' is left unchanged.
            For Each window As AWindow In windowset.Windows
                Select Case window.WindowType
                    Case WindowTypes.Ellipse
                        If Not aboveSpringline Then
                            'We need to set the frame height for the Ellipse window offset in the
                            'nomenclature to pick up generically
                            window.Dimensions.SetDimensionValue("Frame Height", windowset.Height, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Minor Radius", CSng(ellipseCalc.XAxisRadius), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Major Radius", CSng(ellipseCalc.YAxisRadius), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Minor Angle", CSng(ellipseCalc.XAxisAngle), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Major Angle", CSng(ellipseCalc.YAxisAngle), AnsweredBy.IgnoredDependency)
                        End If
                    Case WindowTypes.EllipseAboveSpringline
                        If aboveSpringline Then
                            'We need to set the frame height for the Ellipse window offset in the
                            'nomenclature to pick up generically
                            window.Dimensions.SetDimensionValue("Frame Height", windowset.Height, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Short Side", shortside, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Minor Radius", CSng(ellipseCalc.XAxisRadius), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Major Radius", CSng(ellipseCalc.YAxisRadius), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Minor Angle", CSng(ellipseCalc.XAxisAngle), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Major Angle", CSng(ellipseCalc.YAxisAngle), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Width", windowset.Width, AnsweredBy.IgnoredDependency)
                        End If

                    Case WindowTypes.EyebrowAboveSpringline
                        If Not aboveSpringline Then
                            window.Dimensions.SetDimensionValue("Frame X-Axis", windowset.Width / 2, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Y-Axis", CSng(ellipseCalc.YAxisRadius) - windowset.Height, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Radius", CSng(ellipseCalc.YAxisRadius), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Height", windowset.Height, AnsweredBy.IgnoredDependency)
                            ' This reads back the Y-Axis set just above, so that must come first.
                            ' Radius 50, height 30 and width 60 give a Y-Axis of 20 and a short
                            ' side of sqrt(2500 - 900) - 20 = 20.
                            window.Dimensions.SetDimensionValue("Frame Short Side", CSng(Math.Sqrt(Math.Pow(ellipseCalc.YAxisRadius, 2) - Math.Pow(window.Width / 2, 2)) - window.Dimensions.GetDimensionValue("Frame Y-Axis", 0S)), AnsweredBy.IgnoredDependency)
                        End If
                    Case WindowTypes.HalfEllipseAboveSpringline
                        If aboveSpringline Then
                            window.Dimensions.SetDimensionValue("Frame Height", windowset.Height, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Short Side", shortside, AnsweredBy.IgnoredDependency)
                            ' A half ellipse takes half the set width.
                            window.Dimensions.SetDimensionValue("Frame Width", windowset.Width / 2, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Height", windowset.Height, AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Minor Radius", CSng(ellipseCalc.XAxisRadius), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Major Radius", CSng(ellipseCalc.YAxisRadius), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Minor Angle", CSng(ellipseCalc.XAxisAngle), AnsweredBy.IgnoredDependency)
                            window.Dimensions.SetDimensionValue("Frame Major Angle", CSng(ellipseCalc.YAxisAngle), AnsweredBy.IgnoredDependency)
                        End If
                    Case Else
                        If Not aboveSpringline Then
                            'Get the maximum offset of the clipped corner(s) on the ellipse
                            Dim cornerOffset As Single = ellipseCalc.XAxisRadius - ellipseCalc.XAxisRadius * System.Math.Cos(ellipseCalc.XAxisAngle)
                            ' Compare our width and our ellipse width at our mull stack on our baseline side
                            ' if the difference from the baseline side allowance is just the corner amount
                            ' then we are really a halfEll
                            If window.glass.Count > 0 Then
                                ' The vertical gap between the first glass and the window's own
                                ' start is added to the corner term. With no glass only the corner
                                ' term counts: radius 30 and angle 0.5 rad give 30 - 30·cos 0.5 ≈
                                ' 3.67.
                                cornerOffset += Math.Abs(window.glass(0).StartY - window.StartY)
                            End If

                            ' In the full-ellipse pass any window type not named above lands here
                            ' and has its type changed on the window itself. Windows wider than
                            ' the corner offset become HalfEllipse and the rest become HalfCircle.
                            If window.Width > cornerOffset Then
                                window.WindowType = WindowTypes.HalfEllipse
                                'if a halfell and windows are to be rectangle under it then adjust dimensions accordingly
                                window.Dimensions.SetDimensionValue("Frame Height", CSng(Math.Sqrt(Math.Pow(ellipseCalc.YAxisRadius, 2) - Math.Pow(window.Width - frameCenterX, 2)) - (ellipseCalc.YAxisRadius - windowset.Height)), AnsweredBy.IgnoredDependency)
                                window.Dimensions.SetDimensionValue("Frame Minor Radius", CSng(ellipseCalc.XAxisRadius), AnsweredBy.IgnoredDependency)
                                window.Dimensions.SetDimensionValue("Frame Major Radius", CSng(ellipseCalc.YAxisRadius), AnsweredBy.IgnoredDependency)
                            Else
                                window.WindowType = WindowTypes.HalfCircle
                                ' Height of a circle of the minor radius a at a horizontal
                                ' distance of a - w from its centre, the same distance stored as
                                ' Frame X-Axis. With a 30 and width 5 the height is sqrt(900 -
                                ' 625) ≈ 16.58.
                                window.Dimensions.SetDimensionValue("Frame Height", CSng(Math.Sqrt(Math.Pow(ellipseCalc.XAxisRadius, 2) - Math.Pow(ellipseCalc.XAxisRadius - window.Width, 2))), AnsweredBy.IgnoredDependency)
                                window.Dimensions.SetDimensionValue("Frame X-Axis", CSng(ellipseCalc.XAxisRadius) - window.Width, AnsweredBy.IgnoredDependency)
                                window.Dimensions.SetDimensionValue("Frame Y-Axis", 0S, AnsweredBy.IgnoredDependency)
                                window.Dimensions.SetDimensionValue("Frame Radius", CSng(ellipseCalc.XAxisRadius), AnsweredBy.IgnoredDependency)
                            End If
                        End If
                End Select
            Next
        Else
            ' The mulls keep their height whenever WindowsetsShareVMulls returns True for this
            ' set.
            If Not WindowsetsShareVMulls(windowset) Then
                For Each windowMull As Mull In windowset.mulls
                    windowMull.Height = 0
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills eyebrow arches from the overall radius. With no usable size the set's mulls are
    ''' flattened instead.
    ''' </summary>
    Public Overridable Sub FillEyebrow(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[Eyebrow]>")
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each window As AWindow In windowset.Windows
                ' Radius and Y-Axis are set for every window before the type check because the
                ' cases below read them back. Radius 50 and height 20 give a Y-Axis of 30.
                window.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.IgnoredDependency)
                window.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(window.Dimensions("Frame Radius").Value - windowset.Height, AnsweredBy.IgnoredDependency)
                Select Case window.WindowType
                    Case WindowTypes.Eyebrow
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.IgnoredDependency)
                    Case WindowTypes.HalfCircle
                        ' Half the set width less the window width. For a set 80 wide with a
                        ' window 20 wide, X-Axis is 20 and the height is sqrt(2500 - 400) - 30 ≈
                        ' 15.83.
                        window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((windowset.Width / 2) - window.Width, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(Math.Sqrt(Math.Pow(window.Dimensions("Frame Radius").Value, 2) - Math.Pow(window.Dimensions("Frame X-Axis").Value, 2)) - window.Dimensions("Frame Y-Axis").Value, AnsweredBy.IgnoredDependency)
                    Case WindowTypes.EyebrowAboveSpringline
                        window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(window.Width / 2, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(Math.Sqrt(Math.Pow(window.Dimensions("Frame Radius").Value, 2) - Math.Pow(window.Width / 2, 2)) - window.Dimensions("Frame Y-Axis").Value, AnsweredBy.IgnoredDependency)
                    Case WindowTypes.HalfEyebrowAboveSpringline
                        If window.Facing = FacingTypes.LeftJamb Then

                            ' For a left jamb this is the distance from the window's right edge to
                            ' the set centre. Other facings use the distance from the centre to
                            ' the window's left edge. Both are measured relative to the set's
                            ' StartX.
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((windowset.StartX + windowset.Width / 2) - window.StartX - window.Width, AnsweredBy.IgnoredDependency)
                        Else
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((window.StartX - windowset.StartX) - windowset.Width / 2, AnsweredBy.IgnoredDependency)
                        End If
                        ' Height is taken at X-Axis and short side at X-Axis plus the window
                        ' width. Radius 60, height 20 and a left window spanning 0 to 40 of an
                        ' 80-wide set give Y-Axis 40, X-Axis 0, height 20 and short side sqrt(3600
                        ' - 1600) - 40 ≈ 4.72. A window reaching past the radius makes Math.Sqrt
                        ' return NaN.
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(Math.Sqrt(Math.Pow(window.Dimensions("Frame Radius").Value, 2) - Math.Pow(window.Dimensions("Frame X-Axis").Value, 2)) - window.Dimensions("Frame Y-Axis").Value, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(Math.Sqrt(Math.Pow(window.Dimensions("Frame Radius").Value, 2) - (Math.Pow(window.Dimensions("Frame X-Axis").Value + window.Width, 2))) - window.Dimensions("Frame Y-Axis").Value, AnsweredBy.IgnoredDependency)

                End Select
            Next
        ElseIf Not WindowsetsShareVMulls(windowset) Then
            For Each windowMull As Mull In windowset.mulls
                windowMull.Height = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Above-springline form of the eyebrow fill, which also needs a positive overall short side.
    ''' </summary>
    Public Overridable Sub FillEyebrowAboveSpringline(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[EyebrowAboveSpringline]>")
        ' A short side that is zero or negative is derived only when width, height and radius are
        ' all positive. If it is still not positive afterwards, the fill below is skipped.
        If windowset.Dimensions("Overall Frame Short Side").Value <= 0 AndAlso windowset.Width > 0 AndAlso windowset.Height > 0 AndAlso windowset.Dimensions("Overall Frame Radius").Value > 0 Then
            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(CalcSide(windowset), AnsweredBy.IgnoredDependency)
        End If
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then


            Dim angle1 As Double = Math.Atan(windowset.Width / (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))
            Dim angle2 As Double = Math.PI / 2 - Math.Asin(Math.Sqrt(Math.Pow(windowset.Width, 2) + Math.Pow(windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value, 2)) / 2 / windowset.Dimensions("Overall Frame Radius").Value)
            Dim rise As Double = windowset.Dimensions("Overall Frame Radius").Value * Math.Sin(angle2 - angle1)
            Dim AboveSpringLineRiseY As Double = windowset.Dimensions("Overall Frame Radius").Value * Math.Cos(angle2 - angle1) - windowset.Height


            For Each window As AWindow In windowset.Windows
                window.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.IgnoredDependency)
                window.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(window.Dimensions("Frame Radius").Value - windowset.Height, AnsweredBy.IgnoredDependency)
                Select Case window.WindowType
                    Case WindowTypes.EyebrowAboveSpringline
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(window.Width / 2, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(Math.Sqrt(Math.Pow(window.Dimensions("Frame Radius").Value, 2) - Math.Pow(window.Width / 2, 2)) - window.Dimensions("Frame Y-Axis").Value, AnsweredBy.IgnoredDependency)
                    Case WindowTypes.HalfEyebrowAboveSpringline
                        If window.Facing = FacingTypes.LeftJamb Then
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((windowset.StartX + windowset.Width / 2) - window.StartX - window.Width, AnsweredBy.IgnoredDependency)
                        Else
                            window.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((window.StartX - windowset.StartX) - windowset.Width / 2, AnsweredBy.IgnoredDependency)
                        End If
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(Math.Sqrt(Math.Pow(window.Dimensions("Frame Radius").Value, 2) - Math.Pow(window.Dimensions("Frame X-Axis").Value, 2)) - window.Dimensions("Frame Y-Axis").Value, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Short Side").SetValueAndAnsweredBy(Math.Sqrt(Math.Pow(window.Dimensions("Frame Radius").Value, 2) - (Math.Pow(window.Dimensions("Frame X-Axis").Value + window.Width, 2))) - window.Dimensions("Frame Y-Axis").Value, AnsweredBy.IgnoredDependency)
                End Select
            Next
            ' Any nonzero window count passes as True here. With GrowSize the overall short side
            ' follows the first window's computed short side.
            If windowset.GrowSize AndAlso windowset.Windows.Count Then
                windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Windows(0).Dimensions("Frame Short Side").Value, AnsweredBy.IgnoredDependency)
            End If
            ' This runs in both cases, but CleanShortSideAfterFill makes no change when GrowSize
            ' is set.
            CleanShortSideAfterFill(windowset)
        ElseIf Not WindowsetsShareVMulls(windowset) Then
            For Each windowMull As Mull In windowset.mulls
                windowMull.Height = 0
            Next
        End If


    End Sub

    ''' <summary>
    ''' At this time, only clean up short side value for AboveSpringLine windowsets
    ''' </summary>
    ''' <param name="windowset">The <see cref="AWindowset">windowset</see> to cleanup the short side value of.</param>
    ''' <remarks>Added for delta 3773 - (&quot;The windowsets overall short side dim
    ''' did not match the short side dim of overall and frame of the windows [specifically for short side windows])</remarks>
    Private Sub CleanShortSideAfterFill(ByVal windowset As AWindowset)
        'We only want to clean up the short side dimension when the windowset is not configured to GrowSize and
        'when there are windows in the windowset and when the windowset NumberHigh is set to 1. We don't want to
        'clean up any windowsets which have specific windows where the short side may not equal the overall short side dim.
        If (Not windowset.GrowSize AndAlso windowset.Windows.Count > 0 AndAlso windowset.NumberHigh = 1) Then
            Dim overallShortSideDim As Dimension = windowset.Dimensions("Overall Frame Short Side")
            'If we have the overall short side dimension and it has a positive value we might want to clean up the short side value in our window
            If overallShortSideDim IsNot Nothing AndAlso overallShortSideDim.Value > 0S Then
                ' When the facing is neither jamb, both the first and the last window are checked.
                If windowset.Facing <> FacingTypes.RightJamb Then
                    'Get a handle on the left short side dim of the frame if we know that no matter what we will have a short side at the baseline
                    'which is either this window and / or the last window in the array will have a short side at the baseline (the Head window but
                    'this information will never likely be used but I just figured I would include the logic anyways)
                    '
                    'If our facing is to the left then the window we are interested in is the window at index = 0 and has the short side value we want to
                    'compare to the overall short side value.
                    Dim leftShortSideDim As Dimension = windowset.Windows(0).Dimensions("Frame Short Side")
                    'Do a regular not equal check on the overall short side to the frame left short side
                    If leftShortSideDim IsNot Nothing AndAlso leftShortSideDim.Value <> overallShortSideDim.Value Then
                        'Finally use our EqualWithinTolerance method of comparison to see if we we want to change the left short side to equal exactly the overall short side
                        If EqualWithinTolerance(leftShortSideDim.Value, overallShortSideDim.Value, leftShortSideDim.CompareValueTolerance) Then
                            ' Only a value already within the dimension's tolerance is snapped; a
                            ' larger difference stays as computed.
                            leftShortSideDim.SetValueAndAnsweredBy(overallShortSideDim.Value, AnsweredBy.IgnoredDependency)
                        End If
                    End If
                End If
                If windowset.Facing <> FacingTypes.LeftJamb Then
                    'Get a handle on the right short side dim of the frame if we know that no matter what we will have a short side at the baseline
                    'which is either this window and / or first window in the array will have a short side at the baseline (the Head window but
                    'this information will never likely be used but I just figured I would include the logic anyways)
                    '
                    'If our facing is to the right then the window we are interested in is the window at index = Windows.Count - 1 and has the short side value we want to
                    'compare to the overall short side value.
                    Dim rightShortSideDim As Dimension = windowset.Windows(windowset.Windows.Count - 1).Dimensions("Frame Short Side")
                    'Do a regular not equal check on the overall short side to the frame right short side
                    If rightShortSideDim IsNot Nothing AndAlso rightShortSideDim.Value <> overallShortSideDim.Value Then
                        'Finally use our EqualWithinTolerance method of comparison to see if we we want to change the right short side to equal exactly the overall short side
                        If EqualWithinTolerance(rightShortSideDim.Value, overallShortSideDim.Value, rightShortSideDim.CompareValueTolerance) Then
                            rightShortSideDim.SetValueAndAnsweredBy(overallShortSideDim.Value, AnsweredBy.IgnoredDependency)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Overridable Sub FillFullCircle(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[FullCircle]>")
        ' The overall height is locked even when the width is zero and nothing else gets filled.
        windowset.Dimensions("Overall Frame Height").Locked = True
        If windowset.Width > 0 Then
            ' A full circle's height always follows its width, and the radius is half of that.
            windowset.Height = windowset.Width
            windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy((windowset.Width / 2), AnsweredBy.IgnoredDependency)
            For Each window As AWindow In windowset.Windows
                Select Case window.WindowType
                    Case WindowTypes.FullCircle
                        ' Each circle window uses its own Frame Width, not the set width.
                        window.Dimensions("Frame Height").SetValueAndAnsweredBy(window.Dimensions("Frame Width").Value, AnsweredBy.IgnoredDependency)
                        window.Dimensions("Frame Radius").SetValueAndAnsweredBy((window.Dimensions("Frame Width").Value / 2), AnsweredBy.IgnoredDependency)
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Derives the oval radii from the set size and locks them on both the window and the set.
    ''' </summary>
    Public Overridable Sub FillFullOval(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[FullOval]>")
        If windowset.Width > 0 And windowset.Height > 0 Then
            For Each window As AWindow In windowset.Windows
                Select Case window.WindowType
                    Case WindowTypes.FullOval

                        Dim majorRadiusDimension As Dimension = window.Dimensions("Frame Major Radius")
                        Dim minorRadiusDimension As Dimension = window.Dimensions("Frame Minor Radius")

                        ' Minor radius from the set's half width a and half height b: (sqrt(a² +
                        ' b²) - (a - b)) / 2 / cos(atan(b / a)). For an 80 x 40 set that is (44.72
                        ' - 20) / 2 / 0.8944 ≈ 13.82.
                        minorRadiusDimension.Value = (Math.Sqrt(Math.Pow(windowset.Height / 2, 2) + Math.Pow(windowset.Width / 2, 2)) - ((windowset.Width / 2) - (windowset.Height / 2))) / 2 / Math.Cos(Math.Atan((windowset.Height / 2) / (windowset.Width / 2)))

                        ' Major radius from r + (W/2 - r) / sin(2·atan((H/2 - r) / (W/2 - r))),
                        ' where r is the minor radius set just above, so the two assignments must
                        ' stay in this order. Continuing the 80 x 40 set: 13.82 + 26.18 /
                        ' sin(0.4636) ≈ 13.82 + 58.54 = 72.36.
                        majorRadiusDimension.Value = window.Dimensions("Frame Minor Radius").Value + (windowset.Width / 2 - window.Dimensions("Frame Minor Radius").Value) / Math.Sin(Math.Atan((windowset.Height / 2 - window.Dimensions("Frame Minor Radius").Value) / (windowset.Width / 2 - window.Dimensions("Frame Minor Radius").Value)) * 2)

                        'if we cancel out of the change before filling we get into an error state for this window
                        If Single.IsNaN(window.Dimensions("Frame Major Radius").Value) Then
                            ' For a square set the minor radius comes out at about half the width,
                            ' so the major formula nears 0 / 0 and can give NaN. Falling back to
                            ' the minor radius leaves the window circular.
                            window.Dimensions("Frame Major Radius").Value = window.Dimensions("Frame Minor Radius").Value
                        End If

                        If minorRadiusDimension.Value > majorRadiusDimension.Value Then
                            'Swap minor and major radius so that minor is always less than major
                            Dim temp As Single = majorRadiusDimension.Value
                            majorRadiusDimension.Value = minorRadiusDimension.Value
                            minorRadiusDimension.Value = temp
                        End If

                        'Lock both radii so that the add/delete algs ignore this window
                        minorRadiusDimension.Locked = True
                        majorRadiusDimension.Locked = True

                        'Only want to allow the major/minor radii elsewhere for editing
                        minorRadiusDimension.CommonLocked = CommonLock.CommonLocked
                        majorRadiusDimension.CommonLocked = CommonLock.CommonLocked

                        'Seed the overall major/minor radius required by the frame dimensions (since
                        ' we bypassed the altered dimension logic used to set this)
                        If Not IsNothing(windowset.Dimensions("Overall Frame Minor Radius")) Then
                            ' With several FullOval windows each one overwrites the overall radii,
                            ' so the last such window in the list decides them.
                            windowset.Dimensions("Overall Frame Minor Radius").Value = minorRadiusDimension.Value
                            windowset.Dimensions("Overall Frame Minor Radius").Locked = True
                        End If
                        If Not IsNothing(windowset.Dimensions("Overall Frame Major Radius")) Then
                            windowset.Dimensions("Overall Frame Major Radius").Value = majorRadiusDimension.Value
                            windowset.Dimensions("Overall Frame Major Radius").Locked = True
                        End If
                    End Select
            Next
        End If
    End Sub

#End Region

End Class
