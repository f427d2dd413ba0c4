Partial Public Class Library
    Inherits VSALibrary


    ''' <summary>
    ''' Recomputes an ellipse-topped set: it may relock Overall Frame Height, derives the overall
    ''' radii, reshapes each window by type, then fits every mull to the major arc. Windows(0) is
    ''' read unconditionally, so the set must hold at least one window.
    ''' </summary>
    Public Sub FillEllipse(ByVal windowset As AWindowset)
        '-------------------------------------------------------
        'Optimize or Revert WS CallHeightOverallHeight
        '-------------------------------------------------------

        'call height unlocks overall height when negative
        'both (call <0 OR Lock False) -> unlock parent
        'eg hide call height
        If Not IsNothing(windowset.Windows(0).Dimensions("Call Height")) Then

            ' This runs only when the set may grow. A negative or hidden Call Height on the first
            ' window frees Overall Frame Height, and any other value locks it; without GrowSize
            ' the lock is left unchanged.
            If windowset.GrowSize = True Then
                If (windowset.Windows(0).Dimensions("Call Height").Value < 0 Or _
                    windowset.Windows(0).Dimensions("Call Height").Visible = False) Then
                    windowset.Dimensions("Overall Frame Height").Locked = False
                Else
                    windowset.Dimensions("Overall Frame Height").Locked = True
                End If
            End If
        End If

        '------------------------------------------------------
        'handle semi-circle ellipse
        'minor is half eg rather than solve for minor radius given height and width
        'derive it from half width
        '-------------------------------------------------------

        If windowset.Width > 0 And windowset.Height > 0 Then
            ' frp defaults to 0 when the first window does not carry the offset. It is taken off
            ' the height in every formula below.
            Dim frp As Single = 0
            If Not IsNothing(windowset.Windows(0).Dimensions("Frame Radius Point Offset")) Then
                frp = windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value
            End If

            ' The major radius is derived from the minor radius r already stored on the set: R = r
            ' + (W/2 - r) / sin(2 * atan((H - frp - r) / (W/2 - r))). For example, W = 60, H = 30,
            ' frp = 0 and r = 10 give atan(20/20) = 45 degrees and sin(90) = 1, so R = 30.
            windowset.Dimensions("Overall Frame Major Radius").Value = CSng(windowset.Dimensions("Overall Frame Minor Radius").Value + _
                (windowset.Width / 2 - windowset.Dimensions("Overall Frame Minor Radius").Value) / _
                Math.Sin(System.Math.Atan((windowset.Height - frp - windowset.Dimensions("Overall Frame Minor Radius").Value) / _
                (windowset.Width / 2 - windowset.Dimensions("Overall Frame Minor Radius").Value)) * 2))

            'Resize any windows.
            Dim ws As Window
            ' Order matters here: the Case Else branch rewrites both overall radii, so windows
            ' handled after it see the new values, and windows handled before it used the values
            ' computed above the loop.
            For Each ws In windowset.Windows
                Select Case ws.WindowType
                    Case WindowTypes.RightQuarterEllipse
                        ws.Dimensions("Frame Height").Value = windowset.Height
                        ws.Dimensions("Frame Minor Radius").Value = windowset.Dimensions("Overall Frame Minor Radius").Value
                        ws.Dimensions("Frame Major Radius").Value = windowset.Dimensions("Overall Frame Major Radius").Value
                        ws.Dimensions("Frame Minor Angle").Value = CSng(Math.PI / 2 - System.Math.Atan((windowset.Height - frp) / (windowset.Width / 2)))
                        ws.Dimensions("Frame Major Angle").Value = CSng(Math.PI / 2 - ws.Dimensions("Frame Minor Angle").Value)
                        ' The final angles come from this window's own Height, Width and minor
                        ' radius. The minor angle is then the complement, so the pair sums to PI/2
                        ' radians.
                        ws.Dimensions("Frame Major Angle").Value = CSng(System.Math.Atan((ws.Height - frp - ws.Dimensions("Frame Minor Radius").Value) / _
                                        (ws.Width / 2 - ws.Dimensions("Frame Minor Radius").Value)) * 2)
                        ws.Dimensions("Frame Minor Angle").Value = CSng(Math.PI / 2 - ws.Dimensions("Frame Major Angle").Value)
                    Case WindowTypes.HalfRound
                        ws.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Major Radius").Value 'Set the frame radius to the overall frame major radius.
                        ws.Dimensions("Frame Y-Axis").Value = ws.Dimensions("Frame Radius").Value - windowset.Height                   'Make the frame y-axis equal to the frame radius less the window set height.
                        ws.Dimensions("Frame Height").Value = windowset.Height                                                      'Make the window height equal to the window set height.
                        ws.Dimensions("Frame X-Axis").Value = ws.Width / 2                                                          'Make the window x-axis 1/2 the window width.
                        ' Short side is the arc height at the window's side edges. For example, R
                        ' = 30 with set height 30 gives a Y-axis of 0, and w = 36 gives sqrt(900 -
                        ' 324) = 24. If R is less than w/2, Math.Sqrt returns NaN.
                        ws.Dimensions("Frame Short Side").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                            Math.Pow(CDbl(ws.Width / 2), 2)) - ws.Dimensions("Frame Y-Axis").Value)
                    Case Else

                        '********************************************************************
                        'single window ellipse
                        '********************************************************************

                        Dim Angle As Double                                                                                         'Create a variable to hold the tangent angle.
                        ' The single-window case solves the minor radius from the full set width
                        ' W, not the W/2 the half-ellipse formulas use. With h = Height - frp, r =
                        ' (sqrt(h^2 + W^2) - (W - h)) / 2 / cos(atan(h / W)); for example, W = 40
                        ' and h = 30 give (50 - 10) / 2 / 0.8 = 25.
                        windowset.Dimensions("Overall Frame Minor Radius").Value = CSng((Math.Sqrt(Math.Pow(CDbl(windowset.Height - frp), 2) + Math.Pow(CDbl(windowset.Width), 2)) - _
                            (windowset.Width - windowset.Height + frp)) / 2 / Math.Cos(System.Math.Atan((windowset.Height - frp) / _
                            windowset.Width)))                                                                                      'Calculate the overall minor radius using the Pythagorean Theorem.
                        ' This is the same major-radius formula as above the loop, rerun so it
                        ' uses the minor radius just computed.
                        windowset.Dimensions("Overall Frame Major Radius").Value = CSng(windowset.Dimensions("Overall Frame Minor Radius").Value + _
                            (windowset.Width / 2 - windowset.Dimensions("Overall Frame Minor Radius").Value) / _
                            Math.Sin(System.Math.Atan((windowset.Height - frp - windowset.Dimensions("Overall Frame Minor Radius").Value) / _
                            (windowset.Width / 2 - windowset.Dimensions("Overall Frame Minor Radius").Value)) * 2))                 'Calculate the overall major radius using the Pythagorean Theorem.
                        ' The window width is compared with ellipseTS = r * (1 - cos(PI/2 - 2 *
                        ' atan(...))) to choose between a window cut by both radii and one cut by
                        ' the minor radius alone. For example, r = 20 with an inner angle of 60
                        ' degrees gives 10.
                        Angle = (System.Math.Atan((windowset.Height - frp - windowset.Dimensions("Overall Frame Minor Radius").Value) / _
                         (windowset.Width / 2 - windowset.Dimensions("Overall Frame Minor Radius").Value)) * 2)                     'Calculate the angle of tangency
                        Angle = (Math.PI / 2 - Angle)                                                                               'Calculate the inner angle.
                        Dim ellipseTS As Single
                        ellipseTS = CSng(windowset.Dimensions("Overall Frame Minor Radius").Value - windowset.Dimensions("Overall Frame Minor Radius").Value * Math.Cos(Angle))      'Store the number in the Short Side variable.

                        '8/19/08 - Adjust Minor Radius calculations to allow for presence of 
                        'Below Springline window with Issy or Tri arch 
                        'as then Overall frame minor radius may be large. use the glass height of window below to get smaller minor radius
                        'that can be used to set dimensions on window above
                        If ws.glass.Count > 0 Then
                            ' Only the first glass is used, and Abs ignores the direction of its
                            ' offset from the window. A larger offset widens the threshold, so
                            ' more windows fall into the triangular-quarter branch.
                            ellipseTS = ellipseTS + Math.Abs(ws.glass(0).StartY - ws.StartY)
                        End If

                        ' The window type is rewritten on every call, so a window can switch
                        ' between LeftQuarterEllipse and TriangularQuarter as sizes change. Both
                        ' types land back in this Case Else branch on the next call.
                        If ws.Width > ellipseTS Then
                            ws.WindowType = WindowTypes.LeftQuarterEllipse                                                      'Set the window type equal to a left quarter ellipse.
                            ' This is the height of the major arc at distance |w - W/2| from the
                            ' set centre, less R - H, the part of the circle below the sill. For
                            ' example, R = 30, H = 30, W = 60 and w = 12 give sqrt(900 - 324) - 0
                            ' = 24.
                            ws.Dimensions("Frame Height").Value = CSng(Math.Sqrt(Math.Pow(CDbl(windowset.Dimensions("Overall Frame Major Radius").Value), 2) - _
                                Math.Pow(CDbl(ws.Width - windowset.Width / 2), 2)) - _
                                (windowset.Dimensions("Overall Frame Major Radius").Value - windowset.Height))                  'Set the frame height to the overall frame major radius less the overall frame top frame extent.
                            ws.Dimensions("Frame Minor Radius").Value = windowset.Dimensions("Overall Frame Minor Radius").Value 'Set the frame minor radius to the overall frame minor radius.
                            ws.Dimensions("Frame Major Radius").Value = windowset.Dimensions("Overall Frame Major Radius").Value 'Set the frame major radius to the overall frame major radius.
                        Else                                                                                                        'Element is a triangular quarter.
                            ws.WindowType = WindowTypes.TriangularQuarter                                                       'Set the window type equal to a triangular quarter.
                            ' This is the height of the minor circle at distance r - w from its
                            ' centre, which is also the X-axis set below. The centre lies on the
                            ' sill, so the Y-axis is 0. For example, r = 25 and w = 10 give
                            ' sqrt(625 - 225) = 20.
                            ws.Dimensions("Frame Height").Value = CSng(Math.Sqrt(Math.Pow(CDbl(windowset.Dimensions("Overall Frame Minor Radius").Value), 2) - _
                                Math.Pow(CDbl(windowset.Dimensions("Overall Frame Minor Radius").Value - ws.Width), 2)))        'Set the frame height to the sqrt of (Overall minor radius ^ 2 - (overall minor rad - window width)^2)
                            ws.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Minor Radius").Value          'Set the window radius to the overall frame minor radius.
                            ws.Dimensions("Frame X-Axis").Value = ws.Dimensions("Frame Radius").Value - ws.Width                    'Set the window x-axis to the window radius less the window width.
                            ws.Dimensions("Frame Y-Axis").Value = 0                                                                 'Set the frame y-axis to 0.
                        End If
                End Select
            Next

            '----------------------------------------------------
            'Move and Reshape any mulls
            '----------------------------------------------------

            Dim Mull As Mull
            Dim R As Mull.Radius
            ' Each mull becomes an arc of the major circle. Its centre is at the set's horizontal
            ' middle and at StartY + H - R, so the top of the circle lands on StartY + H, the top
            ' of the set.
            For Each Mull In windowset.mulls
                R = New Mull.Radius                                                                     'Create a radius object.
                R.XCenter = windowset.StartX + CSng(windowset.Width / 2)                                                            'Set the mull x-center point to half the window set width.
                R.YCenter = CSng(windowset.StartY + windowset.Height - windowset.Dimensions("Overall Frame Major Radius").Value)    'Set the mull y-center point to the major radius less the window height.
                R.MullRadius = windowset.Dimensions("Overall Frame Major Radius").Value                                             'Set the mull radius to the major radius.
                Dim FinishAngle As Double
                Dim StartAngle As Double
                ' Angles are in radians from the positive x direction. On either side Math.Acos
                ' returns NaN when a mull edge lies more than R from the centre.
                If Mull.StartX < windowset.StartX + windowset.Width / 2 Then                                                        'The mull start point is in the left side of the ellipse.
                    FinishAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - Mull.StartX - Mull.Width) / R.MullRadius) 'Calculate the left side finish angle.
                    StartAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - Mull.StartX) / R.MullRadius)             'Calculate the left side start angle.
                    ' Height is taken at the mull's edge nearer the centre, where the arc is
                    ' highest, less R - H. For example, with the centre at 0, R = 30 and H = 30, a
                    ' mull from -18 to -12 gives sqrt(900 - 144) = 27.5.
                    Mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(windowset.StartX + windowset.Width / _
                        2 - Mull.StartX - Mull.Width), 2)) - (R.MullRadius - windowset.Height))                                         'Calculate the left height of the mull.
                Else                                                                                                                'The start point of the mull is in the right side of the ellipse.
                    FinishAngle = Math.Acos((Mull.StartX + Mull.Width - windowset.StartX - windowset.Width / 2) / R.MullRadius)          'Calculate the right side finish angle.
                    StartAngle = Math.Acos((Mull.StartX - windowset.StartX - windowset.Width / 2) / R.MullRadius)                       'Calculate the right side start angle.
                    Mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(Mull.StartX - windowset.StartX - _
                                   windowset.Width / 2), 2)) - (R.MullRadius - windowset.Height))                                       'Calculate the right height of the mull.
                End If
                ' R.StartAngle gets the smaller of the two edge angles and EndAngle gets the
                ' positive sweep from it, not an end position. For the left-side mull in the
                ' example below, PI - acos(12/30) = 1.982 and PI - acos(18/30) = 2.214, so the
                ' sweep is 0.232.
                R.StartAngle = CSng(FinishAngle)                                                                                    'Set the start angle to the finish angle.
                R.EndAngle = CSng(StartAngle - FinishAngle)                                                                         'Set the end angle to the start angle less the finish angle.
                Mull.SetShape(R)                                                                                                    'Reshape the mull.
            Next
        Else
            ' When width or height is not positive, the windows keep their old dimensions and the
            ' mulls are flattened to zero height.
            Dim Mull As Mull
            For Each Mull In windowset.mulls
                Mull.Height = 0                                                                                                     'Set the mull height to 0 to make the mull disappear.
            Next
        End If
    End Sub

    ''' <summary>
    ''' This is the springline variant for half-ellipse windows. It requires a positive Overall
    ''' Frame Short Side as well as positive width and height; otherwise the mulls are hidden and
    ''' the windows left unchanged.
    ''' </summary>
    Public Sub FillEllipseAboveSpringline(ByVal windowset As AWindowset)
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then

            '********************************************************************
            'Set new dimensions
            '********************************************************************

            Dim ws As Window
            Dim ShortSide As Single
            For Each ws In windowset.Windows

                Select Case ws.WindowType

                    Case WindowTypes.HalfEllipseAboveTransom

                        ws.Dimensions("Frame Height").Value = windowset.Height                                                      'Set the window height to the window set height.
                        ShortSide = windowset.Dimensions("Overall Frame Short Side").Value
                        ws.Dimensions("Frame Short Side").Value = ShortSide
                        ws.Dimensions("Frame Width").Value = windowset.Dimensions("Overall Frame Width").Value                      'Set the window width to the window set width.
                        ' With a = W/2, h = Height - ShortSide and theta = atan(h/a), r =
                        ' (sqrt(h^2 + a^2) - (a - h)) / 2 / cos(theta). For example, W = 80, H =
                        ' 40 and ShortSide = 10 give a = 40, h = 30 and cos(theta) = 0.8, so r =
                        ' 25.
                        ws.Dimensions("Frame Minor Radius").Value = CSng((Math.Sqrt(Math.Pow((windowset.Height - ShortSide), 2) + _
                            Math.Pow(CDbl(windowset.Width / 2), 2)) - (windowset.Width / 2 - windowset.Height + ShortSide)) / 2 / _
                            Math.Cos(System.Math.Atan((windowset.Height - ShortSide) / (windowset.Width / 2))))                      'Set the Frame Minor Radius = (sqrt((HEight minus ShortSide)^2 + (width/2)^2) - (width/2-height+shortside))/2/cos of the arc tangent of (height minus shortside/width/2)
                        ' With the numbers above, sin(theta) = 0.6, so R = (40 - (25 - 15)) / 0.6
                        ' = 50.
                        ws.Dimensions("Frame Major Radius").Value = CSng((windowset.Width / 2 - (ws.Dimensions("Frame Minor Radius").Value _
                            - ws.Dimensions("Frame Minor Radius").Value * Math.Sin(System.Math.Atan((windowset.Height - ShortSide) / (windowset.Width _
                            / 2))))) / Math.Sin(System.Math.Atan((windowset.Height - ShortSide) / (windowset.Width / 2))))         'Set the major radius to the (width/2-(minor rad - minor rad*sineof the arc tangent of ((height - short side)/width/2)))/ sine of the arc tangent((height-shortside)/(width/2))
                        ' The minor angle is PI/2 - theta and the major angle is theta itself, so
                        ' the pair sums to PI/2. In the example above that is 0.9273 and 0.6435
                        ' radians.
                        ws.Dimensions("Frame Minor Angle").Value = CSng(Math.PI / 2 - System.Math.Atan((windowset.Height - ShortSide) / _
                            (windowset.Width / 2)))                                                                                 'Set the Minor Angle = half Pi - the arc tangent of ((Height - Shortside)/(of width /2))
                        ws.Dimensions("Frame Major Angle").Value = CSng(Math.PI / 2 - ws.Dimensions("Frame Minor Angle").Value)     'Set the Major angle = half Pi - Minor Angle
                        ' The set's radii are copied back from the window, so the mull arcs below
                        ' use the last matching window. If no window is of either half-ellipse
                        ' type, the set keeps its previous radii.
                        windowset.Dimensions("Overall Frame Minor Radius").Value = ws.Dimensions("Frame Minor Radius").Value        'Set the overall frame minor radius to the window's minor radius
                        windowset.Dimensions("Overall Frame Major Radius").Value = ws.Dimensions("Frame Major Radius").Value        'Set the overall frame's major radius to the window's major radius

                    Case WindowTypes.HalfEllipseTrapezoidalBase

                        ws.Dimensions("Frame Height").Value = windowset.Height                                                      'Set the window height to the window set height.
                        ShortSide = windowset.Dimensions("Overall Frame Short Side").Value
                        ws.Dimensions("Frame Short Side").Value = ShortSide
                        ' Only the frame width is halved here. The radii below still use the full
                        ' set half-width, so both halves share one curve.
                        ws.Dimensions("Frame Width").Value = windowset.Dimensions("Overall Frame Width").Value / 2                   'Set the window width to the overall frame width / 2
                        ws.Dimensions("Frame Minor Radius").Value = CSng((Math.Sqrt(Math.Pow((windowset.Height - ShortSide), 2) + _
                            Math.Pow(CDbl(windowset.Width / 2), 2)) - (windowset.Width / 2 - windowset.Height + ShortSide)) / 2 / _
                            Math.Cos(System.Math.Atan((windowset.Height - ShortSide) / (windowset.Width / 2))))                      'Set the FrameMinor Radius = (SQRT((Height minus short side) to the 2nd power + (width/2)^2) - [(width /2) - (height minus short side)])/2/cos of the arctangent of ((height minus shortside/(width/2)) 
                        ws.Dimensions("Frame Major Radius").Value = CSng((windowset.Width / 2 - (ws.Dimensions("Frame Minor Radius").Value _
                            - ws.Dimensions("Frame Minor Radius").Value * Math.Sin(System.Math.Atan((windowset.Height - ShortSide) / (windowset.Width _
                            / 2))))) / Math.Sin(System.Math.Atan((windowset.Height - ShortSide) / (windowset.Width / 2))))         'Set the Major Radius = (((Width/2) - (Minor radius - (MinorRadius * sin of (arctangent of ((height minus shortside)/(width/2))))))/ sin of (arctangent of((height minus shortside)/(width/2)))))
                        ws.Dimensions("Frame Minor Angle").Value = CSng(Math.PI / 2 - System.Math.Atan((windowset.Height - ShortSide) / _
                            (windowset.Width / 2)))                                                                                 'Set the Minor Angle = half Pi - the arc tangent of (Height - Shortside)/(width /2))
                        ws.Dimensions("Frame Major Angle").Value = CSng(Math.PI / 2 - ws.Dimensions("Frame Minor Angle").Value)     'Set the Major angle = half Pi - minor angle
                        windowset.Dimensions("Overall Frame Minor Radius").Value = ws.Dimensions("Frame Minor Radius").Value        'Set the overall minor radius= the window's minor radius
                        windowset.Dimensions("Overall Frame Major Radius").Value = ws.Dimensions("Frame Major Radius").Value        'Set the overall frame's major radius to the window's major radius

                End Select
            Next

            '********************************************************************
            'Move and reshape any mulls
            '********************************************************************

            Dim Mull As Mull
            Dim R As Mull.Radius
            For Each Mull In windowset.mulls
                R = New Mull.Radius                                                                     'Create a radius object.
                R.XCenter = windowset.StartX + CSng(windowset.Width / 2)                                                            'Set the mull x-center point to half the window set width.
                R.YCenter = CSng(windowset.StartY + windowset.Height - windowset.Dimensions("Overall Frame Major Radius").Value)    'Set the mull y-center point to the major radius less the window height.
                R.MullRadius = windowset.Dimensions("Overall Frame Major Radius").Value                                             'Set the mull radius to the major radius.
                Dim FinishAngle As Double
                Dim StartAngle As Double
                If Mull.StartX < windowset.StartX + windowset.Width / 2 Then                                                        'The mull start point is in the left side of the ellipse.
                    FinishAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - Mull.StartX - Mull.Width) / R.MullRadius) 'Calculate the left side finish angle.
                    StartAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - Mull.StartX) / R.MullRadius)             'Calculate the left side start angle.
                    Mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(windowset.StartX + windowset.Width / _
                        2 - Mull.StartX - Mull.Width), 2)) - (R.MullRadius - windowset.Height))                                         'Calculate the left height of the mull.
                Else                                                                                                                'The start point of the mull is in the right side of the ellipse.
                    FinishAngle = Math.Acos((Mull.StartX + Mull.Width - windowset.StartX - windowset.Width / 2) / R.MullRadius)          'Calculate the right side finish angle.
                    StartAngle = Math.Acos((Mull.StartX - windowset.StartX - windowset.Width / 2) / R.MullRadius)                       'Calculate the right side start angle.
                    Mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(Mull.StartX - windowset.StartX - _
                                   windowset.Width / 2), 2)) - (R.MullRadius - windowset.Height))                                       'Calculate the right height of the mull.
                End If
                R.StartAngle = CSng(FinishAngle)                                                                                    'Set the start angle to the finish angle.
                R.EndAngle = CSng(StartAngle - FinishAngle)                                                                         'Set the end angle to the start angle less the finish angle.
                Mull.SetShape(R)                                                                                                    'Reshape the mull.
            Next

        Else                                                                                                                        'The width of the window set is too small.

            Dim Mull As Mull
            For Each Mull In windowset.mulls
                Mull.Height = 0                                                                                                     'Set the mull height to 0 to make the mull disappear.
            Next

        End If

    End Sub

    ''' <summary>
    ''' Eyebrow: every window takes the set's single Overall Frame Radius, with the circle centre R
    ''' - H below the sill. Each window is cut according to its type, and the mulls become arcs of
    ''' the same circle.
    ''' </summary>
    Public Sub FillEyebrow(ByVal windowset As AWindowset)

        '********************************************************************
        'Set new dimensions
        '********************************************************************
        BeforeWindowSetDimensionChangeLogic(windowset.Dimensions("Overall Frame Height"), windowset.Dimensions("Overall Frame Height"), windowset)

        AfterWindowSetDimensionChangeLogic(windowset.Dimensions("Overall Frame Height"), windowset.Dimensions("Overall Frame Height"), windowset)

        If windowset.Width > 0 And windowset.Height > 0 Then                                                                        'A window and a window set height were calculated.

            Dim ws As Window
            For Each ws In windowset.Windows
                ws.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value                            'Set the window radius to the overall frame radius.
                ' Y-axis is how far the circle centre lies below the sill: 0 when R equals the set
                ' height, and positive for a flatter arch. For example, R = 50 and H = 20 give 30.
                ws.Dimensions("Frame Y-Axis").Value = ws.Dimensions("Frame Radius").Value - windowset.Height                        'Set the frame y-axis to the frame radius less the window height.
                Select Case ws.WindowType                                                                                           'Set the new dimensions based on the type of window.
                    Case WindowTypes.TriangularHalfCircle
                        ws.Dimensions("Frame Height").Value = windowset.Height                                                      'Set the frame height to the window set height.
                        ws.Dimensions("Frame X-Axis").Value = windowset.Width / 2                                                   'Set the frame x-axis to 1/2 the window set width.
                    Case WindowTypes.TriangularQuarter
                        ' For example, R = 50, Y-axis 30, W = 80 and w = 10 give an X-axis of 30
                        ' and a height of sqrt(2500 - 900) - 30 = 10.
                        ws.Dimensions("Frame X-Axis").Value = windowset.Width / 2 - ws.Width                                        'Set the frame x-axis to 1/2 the window set width minus the window width.
                        ws.Dimensions("Frame Height").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                                    Math.Pow(CDbl(ws.Dimensions("Frame X-Axis").Value), 2)) - ws.Dimensions("Frame Y-Axis").Value)  'Set the frame height to the sqrt of (radius ^2 - x-axis ^2) less the frame y-axis.
                    Case WindowTypes.HalfRound
                        ws.Dimensions("Frame X-Axis").Value = ws.Width / 2                                                          'Set the frame x-axis to 1/2 the window width.
                        ws.Dimensions("Frame Height").Value = windowset.Height                                                      'Set the frame height to the window set height.
                        ws.Dimensions("Frame Short Side").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                            Math.Pow(CDbl(ws.Width / 2), 2)) - ws.Dimensions("Frame Y-Axis").Value)                                 'Set the frame short side to the sqrt of (radius ^2 - (width / 2) ^2) less the frame y-axis.
                    Case WindowTypes.LowQuarter
                        ' X-axis is the distance from the set centre to the window edge nearest
                        ' it, worked out from StartX on each side. Frame Height is taken at that
                        ' edge and Short Side at x + w, the far edge.
                        If ws.Facing = FacingTypes.Left Then                                                                        'Window is facing left.
                            ws.Dimensions("Frame X-Axis").Value = windowset.StartX + windowset.Width / 2 - ws.StartX - ws.Width     'Set the x-axis to the window set center less the x-axis less the window width.
                        Else                                                                                                        'Window is facing right.
                            ws.Dimensions("Frame X-Axis").Value = ws.StartX - windowset.StartX - windowset.Width / 2                'Set the x-axis to the window x-axis less the window set center.
                        End If
                        ' For example, R = 50, Y-axis 30, X-axis 10 and w = 20 give a height of
                        ' sqrt(2500 - 100) - 30 = 18.99 and a short side of sqrt(2500 - 900) - 30
                        ' = 10.
                        ws.Dimensions("Frame Height").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                            Math.Pow(CDbl(ws.Dimensions("Frame X-Axis").Value), 2)) - ws.Dimensions("Frame Y-Axis").Value)          'Set the frame height to the sqrt of (radius ^2 - x-axis ^2) - the frame y-axis.
                        ws.Dimensions("Frame Short Side").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                            Math.Pow(CDbl(ws.Dimensions("Frame X-Axis").Value + ws.Width), 2)) - ws.Dimensions("Frame Y-Axis").Value)  'Set the short side to the sqrt(radius ^2 - (x-axis + window width) ^2) - the frame y-axis.
                End Select
            Next

            '----------------------------------------------------
            'Move and Reshape any mulls
            '----------------------------------------------------

            Dim mull As Mull
            For Each mull In windowset.mulls
                Dim R As New Mull.Radius                                                                'Create a radius object.
                R.XCenter = windowset.StartX + windowset.Width / 2                                                                  'Set the x-center to the window set center.
                ' Every window's Y-axis was just set to R - H, so reading Windows(0) puts the
                ' centre at StartY + H - R, as for the ellipse arcs. The set must hold a window
                ' whenever it has mulls.
                R.YCenter = windowset.StartY - windowset.Windows(0).Dimensions("Frame Y-Axis").Value                                'Set the y-center to the window set start y less the window y-axis.
                R.MullRadius = windowset.Dimensions("Overall Frame Radius").Value                                                   'Set the radius to the window radius value.
                Dim FinishAngle As Double
                Dim StartAngle As Double
                If mull.StartX < windowset.StartX + windowset.Width / 2 Then                                                        'The mull is in the left side of the radius.
                    FinishAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX - mull.Width) / R.MullRadius) 'Calculate the finish angle of the mull.
                    StartAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX) / R.MullRadius)             'Calculate the start point of the mull.
                    mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(windowset.StartX + windowset.Width / _
                        2 - mull.StartX - mull.Width), 2)) - (R.MullRadius - windowset.Height))                                     'Calculate the new height of the mull.
                Else                                                                                                                'The mull is in the right side of the radius.
                    FinishAngle = Math.Acos((mull.StartX + mull.Width - windowset.StartX - windowset.Width / 2) / R.MullRadius)        'Calculate the finish angle of the mull.
                    StartAngle = Math.Acos((mull.StartX - windowset.StartX - windowset.Width / 2) / R.MullRadius)                       'Calculate the start angle of the mull.
                    mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(mull.StartX - windowset.StartX - _
                                   windowset.Width / 2), 2)) - (R.MullRadius - windowset.Height))                                       'Calculate the new height of the mull.
                End If
                R.StartAngle = CSng(FinishAngle)                                                                                    'Set the start angle new finish angle.
                R.EndAngle = CSng(StartAngle - FinishAngle)                                                                         'Set the end angle to the start angle minus the finish angle.
                mull.SetShape(R)                                                                                                    'Reshape the mull.
            Next
        Else                                                                                                                        'A window and a window set height were not calculated.

            Dim mull As Mull
            For Each mull In windowset.mulls
                mull.Height = 0                                                                                                     'Set the height of the mull to 0 to make the mull disappear.
            Next
        End If

    End Sub

    ''' <summary>
    ''' Works like FillEyebrow, but first moves Overall Frame Height to the tallest window's height.
    ''' </summary>
    Public Sub FillEyebrowAboveSpringline(ByVal windowset As AWindowset)

        '----------------------------------------
        'Existing Above sl windows carry dependent radius as a function of height (unlike ellipse windows).

        'Therefore, here, when JAMB heights of windows are decreased, 
        'highest height of windows in ws must be used to solve for remaining windows. do a pre-check here
        'and change the height to the largest of the windows in the ws. this will use DimensionChangeLogic to reset 
        'the rest of the dims in ws

        '-------------------------------------------
        Dim ws As Window
        ' wsheight starts at 0, so with no windows, or none with a positive height, the overall
        ' height is left alone.
        Dim wsheight As Single

        For Each ws In windowset.Windows
            If ws.Height > wsheight Then wsheight = ws.Height
        Next

        ' This is skipped when the tallest window already matches, so DimensionChangeLogic runs
        ' only on a real change and before the guard below reads the set's dimensions.
        If wsheight > 0 And wsheight <> windowset.Dimensions("Overall Frame Height").Value Then
            windowset.Dimensions("Overall Frame Height").Value = wsheight
            windowset.DimensionChangeLogic( _
            windowset.Dimensions("Overall Frame Height"), _
            windowset.Dimensions("Overall Frame Height"))
        End If

        '-------------------------------------------


        If windowset.Windows.Count = 1 Then
        End If

        ' The short-side check is part of the guard: when the short side is 0 or below, the mulls
        ' are hidden even if width and height are positive.
        If windowset.Width > 0 And windowset.Height > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then    'A window was calcuated and exists.

            For Each ws In windowset.Windows
                ws.Dimensions("Frame Radius").Value = windowset.Dimensions("Overall Frame Radius").Value                            'Set the window radius to the overall frame radius.
                ws.Dimensions("Frame Y-Axis").Value = ws.Dimensions("Frame Radius").Value - windowset.Height                        'Set the frame y-axis to the frame radius less the height
                Select Case ws.WindowType
                    Case WindowTypes.HalfRound
                        ws.Dimensions("Frame Height").Value = windowset.Height                                                      'Set the frame height to the window set height.
                        ws.Dimensions("Frame X-Axis").Value = ws.Width / 2                                                          'Set the frame x-axis to 1/2 the window width.
                        ws.Dimensions("Frame Short Side").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                            Math.Pow(CDbl(ws.Width / 2), 2)) - ws.Dimensions("Frame Y-Axis").Value)
                    Case WindowTypes.LowQuarter
                        If ws.Facing = FacingTypes.Left Then                                                                        'The window is facing left.
                            ws.Dimensions("Frame X-Axis").Value = windowset.StartX + windowset.Width / 2 - ws.StartX - ws.Width     'Set the window x-axis to half the window set width less the window set windox x-axis less the window width.
                        Else                                                                                                        'The window is facing right.
                            ws.Dimensions("Frame X-Axis").Value = ws.StartX - windowset.StartX - windowset.Width / 2                'Set the window x-axis to the window x-axis less half the window set width.
                        End If
                        ws.Dimensions("Frame Height").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                            Math.Pow(CDbl(ws.Dimensions("Frame X-Axis").Value), 2)) - ws.Dimensions("Frame Y-Axis").Value)          'Set the frame height to the sqrt of (frame radius ^ 2 - x-axis ^2) - the frame y-axis.
                        ws.Dimensions("Frame Short Side").Value = CSng(Math.Sqrt(Math.Pow(CDbl(ws.Dimensions("Frame Radius").Value), 2) - _
                            Math.Pow(CDbl(ws.Dimensions("Frame X-Axis").Value + ws.Width), 2)) - ws.Dimensions("Frame Y-Axis").Value)  'Set the frame short side to the sqrt of (frame radius ^ 2 - (x-axis+width) ^2) - the frame y-axis.
                End Select
            Next

            '----------------------------------------------------
            'Move and Reshape any mulls
            '----------------------------------------------------

            Dim mull As Mull
            For Each mull In windowset.mulls
                Dim R As New Mull.Radius                                                                'Create a new radius object.
                R.XCenter = windowset.StartX + windowset.Width / 2                                                                  'Set the radius center x point to 1/2 the window set width.
                ' This is the same centre as in FillEyebrow: StartY - (R - H).
                R.YCenter = windowset.StartY - windowset.Windows(0).Dimensions("Frame Y-Axis").Value                                'Set the radius center y point to the start y point of the window set less the y-axis of the window.
                R.MullRadius = windowset.Dimensions("Overall Frame Radius").Value                                                   'Set the mull radius to the window frame radius.
                Dim FinishAngle As Double
                Dim StartAngle As Double
                If mull.StartX < windowset.StartX + windowset.Width / 2 Then                                                        'The mull is in the the left side of the radius.
                    FinishAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX - mull.Width) / R.MullRadius) 'Calculate the finish angle of the mull.
                    StartAngle = Math.PI - Math.Acos((windowset.StartX + windowset.Width / 2 - mull.StartX) / R.MullRadius)             'Calculate the start angle of the mull.
                    mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(windowset.StartX + windowset.Width / _
                        2 - mull.StartX - mull.Width), 2)) - (R.MullRadius - windowset.Height))                                     'Calculate the height of the mull.
                Else                                                                                                                'The mull is in the right side of the radius.
                    FinishAngle = Math.Acos((mull.StartX + mull.Width - windowset.StartX - windowset.Width / 2) / R.MullRadius)        'Calculate the finish angle of the mull.
                    StartAngle = Math.Acos((mull.StartX - windowset.StartX - windowset.Width / 2) / R.MullRadius)                       'Calculate the start angle of the mull.
                    mull.Height = CSng(Math.Sqrt(Math.Pow(CDbl(R.MullRadius), 2) - Math.Pow(CDbl(mull.StartX - windowset.StartX - _
                        windowset.Width / 2), 2)) - (R.MullRadius - windowset.Height))                                              'Calculate the height of the mull.
                End If
                R.StartAngle = CSng(FinishAngle)                                                                                    'Set the start angle to the finish angle.
                R.EndAngle = CSng(StartAngle - FinishAngle)                                                                         'Set the end angle to the start angle minus the finish angle.
                mull.SetShape(R)                                                                                                    'Reshape the mull.
            Next

        Else                                                                                                                        'The window was not calculated..

            Dim mull As Mull
            For Each mull In windowset.mulls
                mull.Height = 0                                                                                                     'Set the height of the mull to 0.
            Next

        End If

    End Sub

    ''' <summary>
    ''' Forces the set square and locks Overall Frame Height, even when the width is not positive.
    ''' Each full-circle window is sized from its own Frame Width; other window types and the mulls
    ''' are not touched.
    ''' </summary>
    Public Sub FillFullCircle(ByVal windowset As AWindowset)

        windowset.Dimensions("Overall Frame Height").Locked = True

        If windowset.Width > 0 Then 'A window set width was calculated.
            windowset.Height = windowset.Width                                                                                      'Set the window set height to the window set width.
            Dim ws As Window
            For Each ws In windowset.Windows
                Select Case ws.WindowType
                    Case WindowTypes.FullCircle
                        ' For example, a Frame Width of 48 gives a height of 48 and a radius of
                        ' 24.
                        ws.Dimensions("Frame Height").Value = ws.Dimensions("Frame Width").Value                                'Set the height of the window to the width of the window.
                        ws.Dimensions("Frame Radius").Value = ws.Dimensions("Frame Width").Value / 2                            'Set the window radius to one half the width of the window.
                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' Oval: both radii come from the set's half width and half height. Other window types are left
    ''' as they are.
    ''' </summary>
    Public Sub FillFullOval(ByVal windowset As AWindowset)

        '********************************************************************
        'Set new dimensions
        '********************************************************************

        If windowset.Width > 0 And windowset.Height > 0 Then                                                                        'A window width and a window height occur.
            Dim ws As Window
            For Each ws In windowset.Windows
                Select Case ws.WindowType
                    Case WindowTypes.FullOval
                        ' With a = W/2 and b = H/2, r = (sqrt(b^2 + a^2) - (a - b)) / 2 /
                        ' cos(atan(b/a)). For example, W = 80 and H = 60 give r = (50 - 10) / 2 /
                        ' 0.8 = 25, and then the major radius is 25 + 15 / sin(2 * atan(5/15)) =
                        ' 25 + 15 / 0.6 = 50.
                        ws.Dimensions("Frame Minor Radius").Value = CSng((Math.Sqrt(Math.Pow(CDbl(windowset.Height / 2), 2) + _
                            Math.Pow(CDbl(windowset.Width / 2), 2)) - (windowset.Width / 2 - windowset.Height / 2)) / 2 / _
                            Math.Cos(System.Math.Atan(windowset.Height / 2 / (windowset.Width / 2))))
                        'Set the Minor radius = (sqrt((Height/2)^2 + (Width/2)^2) - (Width/2 - Height/2)) / 2/
                        'cos of the arc of the the tangent of Height/2/(width/2)
                        ws.Dimensions("Frame Major Radius").Value = CSng(ws.Dimensions("Frame Minor Radius").Value + _
                            (windowset.Width / 2 - ws.Dimensions("Frame Minor Radius").Value) / _
                            Math.Sin(System.Math.Atan((windowset.Height / 2 - ws.Dimensions("Frame Minor Radius").Value) / _
                            (windowset.Width / 2 - ws.Dimensions("Frame Minor Radius").Value)) * 2))

                        ws.Dimensions("Frame Minor Radius").Locked = True
                        ws.Dimensions("Frame Major Radius").Locked = True

                        ws.Dimensions("Frame Minor Radius").CommonLocked = CommonLock.Locked
                        ws.Dimensions("Frame Major Radius").CommonLocked = CommonLock.Locked

                        ' The set's radii are written and locked only when the set has those
                        ' dimensions; the window radii are set and locked either way.
                        If Not IsNothing(windowset.Dimensions("Overall Frame Minor Radius")) Then
                            windowset.Dimensions("Overall Frame Minor Radius").Value = ws.Dimensions("Frame Minor Radius").Value 'Set the overall minor radius to the window's minor radius.
                            windowset.Dimensions("Overall Frame Minor Radius").Locked = True                                  'Lock the radius to the windowset.
                        End If

                        If Not IsNothing(windowset.Dimensions("Overall Frame Major Radius")) Then
                            windowset.Dimensions("Overall Frame Major Radius").Value = ws.Dimensions("Frame Major Radius").Value 'Set the overall major radius to the window's major radius.
                            windowset.Dimensions("Overall Frame Major Radius").Locked = True                                  'Lock the radius to the windowset.
                        End If
                End Select
            Next
        End If

    End Sub


End Class
