' Computes the arc geometry that each window of an arched windowset needs, for Gothic eyebrow and
' half-round shapes, with and without a straight-sided section below the arc. Each routine reads
' the windowset's overall width, height, radius and short side. It derives where the arc's center
' sits, then writes each window's Frame Radius, Frame X-Axis, Frame Y-Axis, Frame Height and Frame
' Short Side through SetValueAndAnsweredBy with AnsweredBy.Computed. When the overall sizes are
' unusable, the routines instead zero the heights of the windowset's mulls, unless
' WindowsetsShareVMulls says they are shared. Overall dimensions are adjusted before the
' per-window loop, so that loop always reads the final overall values.
Imports WeltaRia
Imports systemMath = System.Math
Imports ZALDETIA.GlobalData.BaseCustomerLibrary
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Fills a Gothic eyebrow windowset whose arc runs from the full frame height down to zero at
    ''' the side. The empty Finally block catches nothing, so any exception from a missing
    ''' dimension, or from NaN arithmetic upstream, reaches the caller unchanged.
    ''' </summary>
    Public Overridable Sub FillGothicEyebrow(ByVal windowset As AWindowset) 'LT-28828
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[GothicEyebrow]>")

        Try
            Dim mull As Mull
            Dim win As AWindow
            Dim AngleA, AngleB As Double
            Dim XShift, YShift As Single

            ' All three sizes must be positive before any trigonometry runs; otherwise control
            ' drops to the mull reset below. All operands of And are evaluated, so the Overall
            ' Frame Radius dimension must exist even when width or height is zero.
            If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Radius").Value > 0 Then
                If Not windowset.Dimensions("Overall Frame Width") Is Nothing Then
                    ' With GrowSize on, the overall height is unlocked so it can follow the
                    ' computed geometry. This happens only when the windowset also carries an
                    ' Overall Frame Width dimension.
                    If windowset.GrowSize Then
                        windowset.Dimensions("Overall Frame Height").Locked = False
                    End If
                End If

                'Calculating location of centerpoint relative to (LX=0,LY=Overall Frame Height)
                AngleA = systemMath.Atan((windowset.Width / 2) / windowset.Height)
                ' The chord from the reference corner to the far end has length L = sqrt((W/2)^2 +
                ' H^2). Asin(L/2/R) is half the angle that chord subtends at the center, so AngleB
                ' is the angle between the chord and the radius to its end. If L/2 exceeds R, Asin
                ' yields NaN and so does every value derived below. Example: W=40, H=15 gives
                ' L=25; with R=25, Asin(0.5) is 30 degrees, so AngleB is 60 degrees, while AngleA
                ' = Atan(20/15) is about 53.13 degrees.
                AngleB = (systemMath.PI / 2) - systemMath.Asin(systemMath.Sqrt((systemMath.Pow(windowset.Width / 2, 2)) + (systemMath.Pow(windowset.Height, 2))) / 2 / windowset.Dimensions("Overall Frame Radius").Value)
                ' Rotating the radius by AngleB-AngleA gives the center's offset. Continuing the
                ' example, the difference is about 6.87 degrees, so XShift is about 25*0.1196 =
                ' 2.99. YShift is about 25*0.9928 - 15 = 9.82, so the center lies about 9.82 below
                ' the frame's base line. Both are stored as Single, so precision drops to single
                ' here.
                XShift = windowset.Dimensions("Overall Frame Radius").Value * systemMath.Sin(AngleB - AngleA)
                YShift = windowset.Dimensions("Overall Frame Radius").Value * systemMath.Cos(AngleB - AngleA) - windowset.Height

                'Filling windows
                For Each win In windowset.Windows
                    ' Every window shares the overall radius and the same vertical center offset;
                    ' the Select below only adds the horizontal placement and the side heights per
                    ' window type.
                    win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.Computed)
                    win.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(YShift, AnsweredBy.Computed)
                    Select Case win.WindowType
                        Case WindowTypes.GothicFillerTransom
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.Computed)
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(XShift, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundTransomWithHead
                            ' The window's horizontal distance from the arc center is XShift plus
                            ' half the set width, minus this window's width. Frame Height is then
                            ' the circle's height at that distance, sqrt(R^2 - X^2), measured from
                            ' the center and corrected by the Y offset. Example: XShift 2.99, W=40
                            ' and a 20-wide window give X=2.99, and sqrt(625 - 8.94) - 9.82 is
                            ' about 15, the full height.
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(XShift + (windowset.Width / 2) - win.Width, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt((systemMath.Pow(win.Dimensions("Frame Radius").Value, 2)) - (systemMath.Pow(win.Dimensions("Frame X-Axis").Value, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundWithRadiusPoint
                            ' Centers the X axis on this window; the short side is the arc's
                            ' height at the window's outer edge, half its width from that axis,
                            ' less the Y offset.
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(win.Width / 2, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow(win.Width / 2, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.GothicLeftFillerRightCorner
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(XShift, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            ' The outer edge sits half a window width beyond the center's
                            ' horizontal offset, so the short side is taken there. If that
                            ' distance exceeds the radius, Sqrt returns NaN.
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow((win.Width / 2) + win.Dimensions("Frame X-Axis").Value, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundFilland
                            ' A filler's X axis is the distance from the arc center to the
                            ' window's near edge. Left-facing windows measure it back from the
                            ' set's midline; others measure it forward from it. In both cases
                            ' XShift is added.
                            If win.Facing = FacingTypes.Left Then
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(((windowset.Width / 2) - win.StartX) - win.Width + XShift, AnsweredBy.Computed)
                            Else
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((win.StartX - (windowset.Width / 2)) + XShift, AnsweredBy.Computed)
                            End If
                            ' Frame Height is the arc height at the near edge (X), and Frame Short
                            ' Side is the arc height at the far edge (X + width). X must be set
                            ' first because both lines read it back.
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow(win.Dimensions("Frame X-Axis").Value, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow(win.Dimensions("Frame X-Axis").Value + win.Width, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                    End Select
                Next
            Else
                ' Geometry could not be computed, so mull heights are cleared unless the vertical
                ' mulls are shared with another windowset.
                If Not WindowsetsShareVMulls(windowset) Then
                    For Each mull In windowset.mulls
                        mull.Height = 0
                    Next
                End If
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills a Gothic eyebrow that sits on a straight section: the same construction as
    ''' FillGothicEyebrow, but the arc spans only the height above Overall Frame Short Side.
    ''' </summary>
    Public Overridable Sub FillGothicEyebrowAboveSpringline(ByVal windowset As AWindowset) 'LT-28828
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[GothicEyebrowAboveSpringline]>")

        Try

            Dim mull As Mull
            Dim win As AWindow
            Dim AngleA, AngleB As Double
            Dim XShift, YShift As Single
            Dim shortSide As Single
            'LT-29520
            'Perform this step before CreateDefaultMullsForWindowset call in OnAfterWindowChange. Else the default mulls are created without applying the call side height.

            If windowset.Windows.Count = 1 Then
                If Not windowset.Windows(0).Dimensions("Call Width") Is Nothing Then
                    ' A visible, positive Call Width drives the short side through
                    ' GetShortSidefromWidth. The result is written only when it is positive and
                    ' actually differs, and only then is DimensionChangeLogic invoked to propagate
                    ' it. This avoids a change cascade when nothing moved.
                    If windowset.Windows(0).Dimensions("Call Width").Visible AndAlso windowset.Windows(0).Dimensions("Call Width").Value > 0 Then
                        shortSide = GetShortSidefromWidth(windowset)
                        If shortSide > 0 And shortSide <> windowset.Dimensions("Overall Frame Short Side").Value Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(shortSide, AnsweredBy.Computed)
                            windowset.DimensionChangeLogic(windowset.Dimensions("Overall Frame Short Side"), windowset.Dimensions("Overall Frame Short Side"))
                        End If
                    End If
                End If
                If Not windowset.Windows(0).Dimensions("Call Height") Is Nothing Then

                    ' Under GrowSize, a negative Call Height unlocks the overall height so it may
                    ' grow, and any other value locks it. Without GrowSize the lock is left as it
                    ' was.
                    If windowset.GrowSize Then
                        If windowset.Windows(0).Dimensions("Call Height").Value < 0 Then
                            windowset.Dimensions("Overall Frame Height").Locked = False
                        Else
                            windowset.Dimensions("Overall Frame Height").Locked = True
                        End If
                    End If

                End If

            End If

            ' The vertical chord leg is the height above the short side, not the full height.
            ' Example: W=40, H=25 and short side 10 give a leg of 15, the same angles as the plain
            ' eyebrow with H=15, so XShift is about 2.99. YShift still subtracts the full height,
            ' giving about 24.82 - 25 = -0.18.
            If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Radius").Value > 0 Then

                'Calculating location of centerpoint relative to (LX=0,LY=Overall Frame Height)
                AngleA = systemMath.Atan((windowset.Width / 2) / (windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value))
                AngleB = (systemMath.PI / 2) - systemMath.Asin(systemMath.Sqrt((systemMath.Pow(windowset.Width / 2, 2)) + (systemMath.Pow(windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value, 2))) / 2 / windowset.Dimensions("Overall Frame Radius").Value)
                XShift = windowset.Dimensions("Overall Frame Radius").Value * systemMath.Sin(AngleB - AngleA)
                YShift = windowset.Dimensions("Overall Frame Radius").Value * systemMath.Cos(AngleB - AngleA) - windowset.Height

                'Filling windows
                For Each win In windowset.Windows
                    ' The per-window formulas are the same as in FillGothicEyebrow. The springline
                    ' only enters through XShift and YShift, which already carry the short side.
                    win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.Computed)
                    win.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(YShift, AnsweredBy.Computed)
                    Select Case win.WindowType
                        Case WindowTypes.GothicFillerTransom
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Radius").Value, AnsweredBy.Computed)
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(XShift, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundTransomWithHead
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(XShift + (windowset.Width / 2) - win.Width, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt((systemMath.Pow(win.Dimensions("Frame Radius").Value, 2)) - (systemMath.Pow(win.Dimensions("Frame X-Axis").Value, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundWithRadiusPoint
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(win.Width / 2, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow(win.Width / 2, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.GothicLeftFillerRightCorner
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(XShift, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow((win.Width / 2) + win.Dimensions("Frame X-Axis").Value, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundFilland
                            If win.Facing = FacingTypes.Left Then
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(((windowset.Width / 2) - win.StartX) - win.Width + XShift, AnsweredBy.Computed)
                            Else
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((win.StartX - (windowset.Width / 2)) + XShift, AnsweredBy.Computed)
                            End If
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow(win.Dimensions("Frame X-Axis").Value, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - (systemMath.Pow(win.Dimensions("Frame X-Axis").Value + win.Width, 2))) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                    End Select
                Next
                ' Runs once, after every window has been given its short side, so it sees the
                ' finished values of the whole set.
                CleanShortSideAfterFill(windowset)
            Else
                If Not WindowsetsShareVMulls(windowset) Then
                    For Each mull In windowset.mulls
                        mull.Height = 0
                    Next
                End If
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills a semicircular windowset whose radius is half its width and whose center sits on the
    ''' base line, so every window's Y axis is zero.
    ''' </summary>
    Public Overridable Sub FillHalfRound(ByVal windowset As AWindowset) 'LT-28828
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[HalfRound]>")

        Try
            Dim mull As Mull
            Dim win As AWindow = Nothing

            ' The overall height is locked before anything else, even when the width is zero,
            ' because a half round's height is fixed by its width.
            windowset.Dimensions("Overall Frame Height").Locked = True

            If windowset.Width > 0 Then
                'Temporarily setting overall dimensions
                windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)

                For Each win In windowset.Windows
                    Select Case win.WindowType
                        Case WindowTypes.HalfRoundWithRadiusPoint
                            ' The X axis is centered on the window. The short side is the arc
                            ' height at the window's edge: W=48 and a 24-wide window give sqrt(576
                            ' - 144), about 20.78.
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(win.Width / 2, AnsweredBy.Computed)
                            win.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(0, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(windowset.Width / 2, 2) - systemMath.Pow(win.Width / 2, 2)) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.HalfRound
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundTransomWithHead
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                            ' Frame X-Axis first holds the absolute position of the arc center,
                            ' StartX + W/2. This is compared with the window's span and then
                            ' replaced by a distance relative to the window.
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((windowset.StartX + (windowset.Width / 2)), AnsweredBy.Computed)
                            win.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(0, AnsweredBy.Computed)
                            ' When the center falls inside the window, the window reaches the full
                            ' radius in height. A right-facing window gets its axis at half its
                            ' own width (the expression reduces to win.Width/2), and any other
                            ' facing gets zero.
                            If win.Dimensions("Frame X-Axis").Value >= win.StartX And win.Dimensions("Frame X-Axis").Value <= (win.StartX + win.Width) Then
                                win.Dimensions("Frame Height").SetValueAndAnsweredBy(win.Dimensions("Frame Radius").Value, AnsweredBy.Computed)
                                If win.Facing = FacingTypes.Right Then
                                    win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((((win.StartX + win.Width) - win.StartX)) / 2, AnsweredBy.Computed)
                                Else
                                    win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(0, AnsweredBy.Computed)
                                End If
                                ' LT-28237 - Adjust math if overall frame x-axis is off the window
                            ElseIf win.Dimensions("Frame X-Axis").Value > win.StartX + win.Width Then
                                ' Center right of the window: the height is taken at the window's
                                ' right edge. Height is computed before the axis is overwritten,
                                ' because it still needs the absolute center. Example: W=48 from
                                ' StartX 0 and a window 0..12 give sqrt(576 - 144), about 20.78,
                                ' and an axis of 24 - 12 = 12.
                                win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - systemMath.Pow(systemMath.Abs(((win.StartX + win.Width) - win.Dimensions("Frame X-Axis").Value)), 2)), AnsweredBy.Computed)
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(win.Dimensions("Frame X-Axis").Value - (win.StartX + win.Width), AnsweredBy.Computed)
                            ElseIf win.Dimensions("Frame X-Axis").Value < win.StartX Then
                                ' Mirror case with the center left of the window: the height is
                                ' measured at the left edge, and the axis becomes the gap from the
                                ' center to that edge.
                                win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(win.Dimensions("Frame Radius").Value, 2) - systemMath.Pow(systemMath.Abs((win.StartX - win.Dimensions("Frame X-Axis").Value)), 2)), AnsweredBy.Computed)
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(win.StartX - win.Dimensions("Frame X-Axis").Value, AnsweredBy.Computed)
                            End If

                        Case WindowTypes.HalfRoundFilland
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                            If win.Facing = FacingTypes.Left Then
                                ' The axis is measured from the set's midpoint, StartX + W/2, to
                                ' the filler's edge nearest it. Example, right-facing: set StartX
                                ' 0, W=48 and window StartX 36 give 36 - 0 - 24 = 12.
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(((windowset.StartX + (windowset.Width / 2)) - win.StartX) - win.Width, AnsweredBy.Computed)
                            Else
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((win.StartX - windowset.StartX) - (windowset.Width / 2), AnsweredBy.Computed)
                            End If
                            win.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(0, AnsweredBy.Computed)
                            ' Height is at the near edge and the short side at the far edge. In
                            ' the example, the height is sqrt(576 - 144), about 20.78, and the
                            ' short side is sqrt(576 - 576) = 0 where the window meets the
                            ' springline.
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(windowset.Width / 2, 2) - systemMath.Pow(win.Dimensions("Frame X-Axis").Value, 2)) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(windowset.Width / 2, 2) - systemMath.Pow(win.Dimensions("Frame X-Axis").Value + win.Width, 2)) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.InfillSquareHead
                            ' A square-headed infill is as tall as it is wide, and its radius is
                            ' that width less the radius point offset.
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(win.Width, AnsweredBy.Computed)
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(win.Width - win.Dimensions("Frame Radius Point Offset").Value, AnsweredBy.Computed)

                    End Select
                Next
            Else
                If Not WindowsetsShareVMulls(windowset) Then
                    For Each mull In windowset.mulls
                        mull.Height = 0
                    Next
                End If
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills a half round set on a straight section: the arc radius is half the width and the short
    ''' side is the height below the arc's base line.
    ''' </summary>
    Public Overridable Sub FillHalfRoundAboveSpringline(ByVal windowset As AWindowset) 'GlobalLogic [GeometricFillWindows("HalfRoundAboveSpringline")] 'LT-28829
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetFillWindows -> GeometricFillWindows[HalfRoundAboveSpringline]>")

        Try
            Dim mull As Mull
            Dim win As AWindow

            'LT-29586 To get burger start and burger height normalizations on the soffit look
            Dim localLook As ALook(Of ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection) = windowset.Look
            Dim widthFromLook As Single

            ' Setting the look width to half round based on second size
            If Not localLook Is Nothing AndAlso PkLook.LookWorkflowEnabled(windowset) Then
                widthFromLook = CSng(localLook.GetWidth())
                If widthFromLook > 0 Then
                    Dim secondSize As Dimension = windowset.Dimensions("Look Second Size")
                    ' Look Second Size is kept at half the look width, within 0.001. When it
                    ' drifts, the overall short side is first set to -1 and then the change is
                    ' tracked through TrackDimensionChange rather than assigned directly.
                    If Not secondSize Is Nothing AndAlso Not CommonLibrary.GeneralMath.EqualWithinTolerance(secondSize.Value, (widthFromLook / 2), 0.001) Then
                        windowset.Dimensions.SetDimensionValue("Overall Frame Short Side", -1, AnsweredBy.Computed)

                        windowset.TrackDimensionChange(secondSize, (widthFromLook / 2), AnsweredBy.Computed)
                    End If
                End If
            End If

            'LT-29366
            If windowset.Width > 0 Then
                ' For a two-wide set whose first window has a radius point offset, the width is
                ' rebuilt from that window. Example: width 30 with offset 6 gives (30 - 6) * 2 =
                ' 48.
                If windowset.NumberWide = 2 AndAlso windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value > 0 Then
                    windowset.Width = (windowset.Windows(0).Width - windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value) * 2
                End If

                ' The short side is derived from height only when the height exceeds the radius
                ' (W/2); otherwise the existing short side is kept. Example: height 34 and W=48
                ' give a short side of 10.
                If (windowset.Dimensions("Overall Frame Height").Value - (windowset.Width / 2)) > 0 Then
                    windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - (windowset.Width / 2), AnsweredBy.Computed)

                End If
                ' Height is then re-derived as short side + W/2, so the two stay consistent. The
                ' radius is whatever remains of the height above the short side, 34 - 10 = 24 in
                ' the example. If the short side is not positive, the height is left as it was.
                If windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                    windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value + (windowset.Width / 2), AnsweredBy.Computed)
                End If
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value, AnsweredBy.Computed)
            End If


            If windowset.Width > 0 And windowset.Height > 0 Then
                For Each win In windowset.Windows
                    Select Case win.WindowType
                        Case WindowTypes.HalfRoundBullnose
                            ' A bullnose takes its radius from its own width and puts the rest of
                            ' its own frame height into the short side.
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(win.Dimensions("Frame Height").Value - (win.Width / 2), AnsweredBy.Computed)
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(win.Width / 2, AnsweredBy.Computed)
                        Case WindowTypes.HalfRoundWithRadiusPoint
                            win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(win.Width / 2, AnsweredBy.Computed)
                            ' A negative Y offset equal to the overall short side raises the arc
                            ' center by that amount. Subtracting it therefore adds the short side
                            ' to each arc height below.
                            win.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(-windowset.Dimensions("Overall Frame Short Side").Value, AnsweredBy.Computed)
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(windowset.Width / 2, 2) - systemMath.Pow(win.Width / 2, 2)) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundHead
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(windowset.Height, AnsweredBy.Computed)
                            ' The radius is the window width less its radius point offset. The
                            ' short side is the window's Height property minus that radius, not
                            ' the Frame Height set just above.
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(win.Width - win.Dimensions("Frame Radius Point Offset").Value, AnsweredBy.Computed)
                            win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(win.Height - win.Dimensions("Frame Radius").Value, AnsweredBy.Computed)

                        Case WindowTypes.HalfRoundFilland
                            win.Dimensions("Frame Radius").SetValueAndAnsweredBy(windowset.Width / 2, AnsweredBy.Computed)
                            If win.Facing = FacingTypes.Left Then
                                ' Axis placement is the same as the plain half round filler: the
                                ' distance from the set's midpoint to the filler's near edge.
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy(((windowset.StartX + (windowset.Width / 2)) - win.StartX) - win.Width, AnsweredBy.Computed)
                            Else
                                win.Dimensions("Frame X-Axis").SetValueAndAnsweredBy((win.StartX - windowset.StartX) - (windowset.Width / 2), AnsweredBy.Computed)
                            End If
                            win.Dimensions("Frame Y-Axis").SetValueAndAnsweredBy(-windowset.Dimensions("Overall Frame Short Side").Value, AnsweredBy.Computed)
                            ' The near-edge height is the arc height at X plus the overall short
                            ' side, carried in through the negative Y offset.
                            win.Dimensions("Frame Height").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(windowset.Width / 2, 2) - systemMath.Pow(win.Dimensions("Frame X-Axis").Value, 2)) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)
                            'LT-29059 & LT-29089
                            If systemMath.Round(windowset.Width / 2, 4) = systemMath.Round(win.Dimensions("Frame X-Axis").Value + win.Width, 4) Then
                                win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value, AnsweredBy.Computed)
                            Else

                                ' Otherwise the far-edge height is the arc height at X + width,
                                ' raised by the overall short side.
                                win.Dimensions("Frame Short Side").SetValueAndAnsweredBy(systemMath.Sqrt(systemMath.Pow(windowset.Width / 2, 2) - systemMath.Pow(win.Dimensions("Frame X-Axis").Value + win.Width, 2)) - win.Dimensions("Frame Y-Axis").Value, AnsweredBy.Computed)
                            End If

                    End Select
                Next
            Else
                ' Width or height is not positive, so there is no arc to fill; unshared mulls are
                ' collapsed to zero height.
                If Not WindowsetsShareVMulls(windowset) Then
                    For Each mull In windowset.mulls
                        mull.Height = 0
                    Next
                End If
            End If

        Finally

        End Try
    End Sub

End Class
