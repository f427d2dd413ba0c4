Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia
Partial Public Class NonCS_DimensionLogic
    Inherits WeltaRia.VSAPKLibrary
#Region "Window Dimensions"

    Public Overridable Sub MullShapingHalfRound(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose: Half round. Radius equals height.
        '
        'Assumptions: Mull wall radius is equal to the width of the outside
        ' of the frame.
        'Dimensioning: r = oa; sqrt(height/2)=oc; sqrt ((r-h+2oc)2+b2)
        '================================================================
        With Windowset

            Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc
            Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
            Dim currentMull As Mull
            Dim newAngle As Double         'Angle of mull, not always the same as angleStart due to the mull profile
            Dim radiusSize As Mull.Radius
            Dim verticalOffset As Single

            If .Width > 0 Then
                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    radiusSize.XCenter = .StartX + (.Width / 2)
                    radiusSize.MullRadius = .Dimensions("Overall Frame Radius").Value
                    ' The centre sits Radius - Height below StartY, which is exactly StartY when
                    ' the radius equals the height.
                    radiusSize.YCenter = .StartY - (radiusSize.MullRadius - .Height)

                    Select Case GetMullShapingPosition(currentMull, Windowset)
                        Case MullShapingPosition.Middle
                            ' Angles are measured from the positive X axis with Y up. A left-side
                            ' mull therefore lands between PI/2 and PI, and a right-side one
                            ' between 0 and PI/2. Each edge must lie within one radius of the
                            ' centre or Acos returns NaN, and a zero radius also gives NaN.
                            newAngle = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                            angleStart = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX) / radiusSize.MullRadius)
                            ' This reduces to Radius + (StartY - Radius + Height) - StartY, which
                            ' is Height, so a middle mull always reaches the crown.
                            heightOffset = radiusSize.MullRadius + radiusSize.YCenter - .StartY

                        Case MullShapingPosition.Left
                            newAngle = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                            angleStart = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX) / radiusSize.MullRadius)
                            ' This is the arc height above the base at the mull's right edge, the
                            ' edge nearer the crown. Example: Width 48, Height 24, radius 24,
                            ' StartX 0 and a mull at 10 with width 2 give a distance of 12 and
                            ' sqrt(576 - 144) = 20.78.
                            heightOffset = System.Math.Sqrt((radiusSize.MullRadius ^ 2) - (((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) ^ 2)) - (radiusSize.MullRadius - .Height)

                        Case MullShapingPosition.Right
                            newAngle = System.Math.Acos((currentMull.StartX + currentMull.Width - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                            angleStart = System.Math.Acos((currentMull.StartX - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                            ' On the right side the mull's left edge is nearer the crown, so its
                            ' distance from the centre sets the height.
                            heightOffset = System.Math.Sqrt((radiusSize.MullRadius ^ 2) - ((currentMull.StartX - .StartX - (.Width / 2)) ^ 2)) - (radiusSize.MullRadius - .Height)
                    End Select
                    radiusSize.StartAngle = newAngle
                    ' StartAngle is the angle at the mull's right edge, and EndAngle is the sweep
                    ' to its left edge. The angle falls from left to right, so the sweep is
                    ' positive. For the mull above it is 2.195 - 2.094 = 0.101.
                    radiusSize.EndAngle = angleStart - newAngle

                    ' When windowsets share vertical mulls, a mull may start away from this
                    ' frame's base. Its height counts from its own StartY, so the gap is added.
                    ' Example: a frame at 30 with a mull starting at 0 adds 30.
                    If WindowsetsShareVMulls(Windowset) Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If
                    currentMull.SetShape(radiusSize)
                Next
            End If
        End With
    End Sub
    Public Overridable Sub MullShapingHalfRoundAboveSpringline(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose: Half Round Above Springline.
        '
        'Assumptions: This type always has a mull, otherwise it's half round
        'Dimensioning: r = oa; sqrt(height/2)=oc; sqrt ((r-h+2oc)2+b2)
        '================================================================
        With Windowset

            Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc
            Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
            Dim currentMull As Mull
            Dim newAngle As Double        'Angle of mull, not always the same as angleStart due to the mull profile
            Dim radiusSize As Mull.Radius
            Dim verticalOffset As Single

            If .Width > 0 AndAlso .Height > 0 Then
                ' With the Look workflow enabled, no mull is reshaped here, and each keeps
                ' whatever height and shape it had.
                If PkLook.LookWorkflowEnabled(Windowset) = False Then
                    For Each currentMull In .mulls
                        radiusSize = New Mull.Radius
                        radiusSize.XCenter = (.StartX + (.Width / 2))
                        ' The arc radius is half the width, independent of Height.
                        radiusSize.MullRadius = .Width / 2
                        radiusSize.YCenter = (.StartY - .Windows(0).Dimensions("Frame Y-Axis").Value)
                        radiusSize.YCenter = (.StartY - -.Dimensions("Overall Frame Short Side").Value)
                        Select Case GetMullShapingPosition(currentMull, Windowset)
                            Case MullShapingPosition.Middle
                                newAngle = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                                angleStart = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX) / radiusSize.MullRadius)
                                ' A middle mull takes the full frame height.
                                heightOffset = .Height
                            Case MullShapingPosition.Left
                                newAngle = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                                angleStart = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX) / radiusSize.MullRadius)
                                ' When the frame is taller than the arc radius, Radius - Height is
                                ' negative, which adds Height - Radius to the arc height.
                                heightOffset = (System.Math.Sqrt((radiusSize.MullRadius ^ 2) - (((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) ^ 2)) - (radiusSize.MullRadius - .Height))
                            Case MullShapingPosition.Right
                                newAngle = System.Math.Acos((currentMull.StartX + currentMull.Width - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                                angleStart = System.Math.Acos((currentMull.StartX - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                                heightOffset = (System.Math.Sqrt((radiusSize.MullRadius ^ 2) - ((currentMull.StartX - .StartX - (.Width / 2)) ^ 2)) - (radiusSize.MullRadius - .Height))
                            ' A mull with no shaping position is left untouched: no height and no
                            ' shape.
                            Case MullShapingPosition.None
                                Continue For
                        End Select

                        radiusSize.StartAngle = newAngle
                        radiusSize.EndAngle = angleStart - newAngle
                        If WindowsetsShareVMulls(Windowset) Then
                            verticalOffset = .StartY - currentMull.StartY
                            currentMull.Height = heightOffset + verticalOffset
                        Else
                            currentMull.Height = heightOffset
                        End If
                        currentMull.SetShape(radiusSize)
                    Next
                End If
            End If
        End With
    End Sub

    '2) Gothic eyebrow
    Public Overridable Sub MullShapingGothicEyebrow(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose: Gothic Eyebrow. Radius = half of the length between the
        ' abscissa of the two ends of the shape.
        'Assumptions: R, Angle a, Angle b can be found without dividing by
        ' 0. The angle between the bottom of the frame and the center line
        ' of the shape is equal to the angle between the center line of the
        ' shape and the abscissa at the two ends of the shape.
        '================================================================
        With Windowset
            ' These checks keep the Atan and Asin divisors non-zero. And evaluates all three, so
            ' the radius lookup runs even when Width is zero.
            If .Width > 0 And .Height > 0 And .Dimensions("Overall Frame Radius").Value > 0 Then
                Dim angleOverallStart As Double
                Dim angleOverallEnd As Double
                Dim angleOverall As Double
                ' This is the angle between the vertical through the apex and the chord from a
                ' bottom corner to the apex. Height is the divisor, and the guard keeps it above
                ' zero.
                angleOverallStart = Math.Atan((.Width / 2) / (.Height))
                ' Half the chord from a bottom corner to the apex is divided by the radius and fed
                ' to Asin, so the radius must be at least half that chord or the angle is NaN.
                ' Asin gives half the angle the chord spans at the circle's centre. PI/2 minus it
                ' is the angle between the chord and the radius at the chord's end.
                angleOverallEnd = PI / 2 - Math.Asin(Math.Sqrt((((.Width / 2)) ^ 2) + (.Height ^ 2)) / 2 / (.Dimensions("Overall Frame Radius").Value))
                angleOverall = angleOverallEnd - angleOverallStart

                Dim xPosition As Single
                ' The difference of the two angles places the centre of one side's arc relative to
                ' the apex. Example: Width 48, Height 24 and radius 30 give a chord of 33.94 and
                ' angles of 0.785 and 0.970. Their difference is 0.184, so xPosition is 5.50 and
                ' yPosition is 29.49 - 24 = 5.49.
                xPosition = (.Dimensions("Overall Frame Radius").Value) * (Math.Sin(angleOverall))
                Dim yPosition As Single
                ' yPosition is how far the centre lies below the bottom of the frame. With the
                ' example numbers, a circle of radius 30 centred 5.50 right of the middle and 5.49
                ' below StartY passes through both the apex and the bottom-left corner.
                yPosition = ((.Dimensions("Overall Frame Radius").Value) * (Math.Cos(angleOverall)) - (.Height))

                Dim currentMull As Mull
                Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
                Dim radiusSize As Mull.Radius
                Dim verticalOffset As Single
                Dim point As Mull.PointTop
                Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc
                Dim angleEnd As Double            'Angle from the center of the imaginary circle to the start of the drawn arc

                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    point = New Mull.PointTop
                    Select Case GetMullShapingPosition(currentMull, Windowset)
                        Case MullShapingPosition.Middle
                            point.Width = currentMull.Width
                            ' This is the square root of R^2 - xPosition^2, minus yPosition, which
                            ' is the apex height. It comes back to Height (24 in the example), so
                            ' a middle mull reaches the point.
                            heightOffset = ((Math.Sqrt(((.Dimensions("Overall Frame Radius").Value) ^ 2) - ((xPosition) ^ 2))) - yPosition)
                            ' The first window on each side must exist, and the collection must be
                            ' a List(Of IMulled) at run time. Otherwise the CType or the index
                            ' throws.
                            point.LeftHeight = CType(currentMull.LeftWindows, List(Of IMulled))(0).Height
                            point.RightHeight = CType(currentMull.RightWindows, List(Of IMulled))(0).Height

                        Case MullShapingPosition.Left
                            ' A left-side mull lies on the arc whose centre is right of the
                            ' midline. Crossing the two arcs this way is what gives the pointed
                            ' gothic top.
                            radiusSize.XCenter = (.StartX + (.Width / 2)) + (xPosition)
                            radiusSize.YCenter = (.StartY - yPosition)
                            radiusSize.MullRadius = .Dimensions("Overall Frame Radius").Value
                            angleStart = PI - System.Math.Acos(((radiusSize.XCenter - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius))
                            angleEnd = PI - System.Math.Acos(((radiusSize.XCenter - currentMull.StartX) / radiusSize.MullRadius))
                            ' This uses the mull's right edge, which is nearer the apex and so
                            ' taller, so the bar meets the arc across its whole width.
                            heightOffset = (Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((radiusSize.XCenter - currentMull.StartX - currentMull.Width) ^ 2)))) - (yPosition)

                        Case MullShapingPosition.Right
                            ' This mirrors the left side: the right half's arc is centred left of
                            ' the midline.
                            radiusSize.XCenter = (.StartX + (.Width / 2)) - (xPosition)
                            radiusSize.YCenter = (.StartY - yPosition)
                            radiusSize.MullRadius = .Dimensions("Overall Frame Radius").Value
                            angleStart = System.Math.Acos(((currentMull.StartX + currentMull.Width - radiusSize.XCenter) / radiusSize.MullRadius))
                            angleEnd = System.Math.Acos(((currentMull.StartX - radiusSize.XCenter) / radiusSize.MullRadius))
                            ' On the right side the taller edge is the mull's left edge, so that
                            ' edge sets the height.
                            heightOffset = ((Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((currentMull.StartX - (radiusSize.XCenter)) ^ 2)))) - (yPosition))
                    End Select

                    radiusSize.StartAngle = angleStart
                    radiusSize.EndAngle = angleEnd - angleStart

                    If WindowsetsShareVMulls(Windowset) Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If
                    ' Only Left and Right mulls are given a positive radius here, so any other
                    ' mull falls to the pointed-top shape.
                    If radiusSize.MullRadius > 0 Then
                        currentMull.SetShape(radiusSize)
                    Else
                        ' Window heights are measured from the base; adding StartY turns them into
                        ' Y coordinates for the pointed top.
                        point.LeftHeight += .StartY
                        point.RightHeight += .StartY
                        currentMull.SetShape(point)
                    End If
                    radiusSize = Nothing
                    point = Nothing

                Next
            End If
        End With
    End Sub
    Public Overridable Sub MullShapingGothicEyebrowAboveSpringline(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose: Gothic Eyebrow. Radius = half of the length between the
        ' abscissa of the two ends of the shape.
        'Assumptions: R, Angle a, Angle b can be found without dividing by
        ' 0. The angle between the bottom of the frame and the center line
        ' of the shape is equal to the angle between the center line of the
        ' shape and the abscissa at the two ends of the shape.
        '================================================================
        With Windowset
            If .Width > 0 And .Height > 0 And .Dimensions("Overall Frame Radius").Value > 0 Then
                Dim angleOverallStart As Double
                Dim angleOverallEnd As Double
                Dim angleOverall As Double
                ' Here the chord runs from the top of a straight leg to the apex, so the rise used
                ' is Height minus the short side rather than the full Height.
                angleOverallStart = Math.Atan((.Width / 2) / (.Height - .Dimensions("Overall Frame Short Side").Value))
                angleOverallEnd = PI / 2 - Math.Asin(Math.Sqrt((((.Width / 2)) ^ 2) + ((.Height - .Dimensions("Overall Frame Short Side").Value) ^ 2)) / 2 / (.Dimensions("Overall Frame Radius").Value))
                angleOverall = angleOverallEnd - angleOverallStart

                Dim xPosition As Single
                xPosition = (.Dimensions("Overall Frame Radius").Value) * (Math.Sin(angleOverall))
                Dim yPosition As Single
                ' The angle comes from the rise above the legs, but yPosition still subtracts the
                ' full Height. As a result, StartY - yPosition puts the centre R*cos(angleOverall)
                ' below the apex. yPosition is negative when the centre sits above the base.
                yPosition = ((.Dimensions("Overall Frame Radius").Value) * (Math.Cos(angleOverall)) - (.Height))

                Dim currentMull As Mull
                Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
                Dim radiusSize As Mull.Radius
                Dim verticalOffset As Single
                Dim point As Mull.PointTop
                Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc
                Dim angleEnd As Double            'Angle from the center of the imaginary circle to the start of the drawn arc


                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    point = New Mull.PointTop
                    Select Case GetMullShapingPosition(currentMull, Windowset)
                        Case MullShapingPosition.Middle
                            point.Width = currentMull.Width
                            heightOffset = ((Math.Sqrt(((.Dimensions("Overall Frame Radius").Value) ^ 2) - ((xPosition) ^ 2))) - yPosition)
                            point.LeftHeight = CType(currentMull.LeftWindows, List(Of IMulled))(0).Height
                            point.RightHeight = CType(currentMull.RightWindows, List(Of IMulled))(0).Height

                        Case MullShapingPosition.Left
                            radiusSize.XCenter = (.StartX + (.Width / 2)) + (xPosition)
                            radiusSize.YCenter = (.StartY - yPosition)
                            radiusSize.MullRadius = .Dimensions("Overall Frame Radius").Value
                            angleStart = PI - System.Math.Acos(((radiusSize.XCenter - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius))
                            angleEnd = PI - System.Math.Acos(((radiusSize.XCenter - currentMull.StartX) / radiusSize.MullRadius))
                            heightOffset = (Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((radiusSize.XCenter - currentMull.StartX - currentMull.Width) ^ 2)))) - (yPosition)

                        Case MullShapingPosition.Right
                            radiusSize.XCenter = (.StartX + (.Width / 2)) - (xPosition)
                            radiusSize.YCenter = (.StartY - yPosition)
                            radiusSize.MullRadius = .Dimensions("Overall Frame Radius").Value
                            angleStart = System.Math.Acos(((currentMull.StartX + currentMull.Width - radiusSize.XCenter) / radiusSize.MullRadius))
                            angleEnd = System.Math.Acos(((currentMull.StartX - radiusSize.XCenter) / radiusSize.MullRadius))
                            heightOffset = (Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((currentMull.StartX - (radiusSize.XCenter)) ^ 2)))) - (yPosition)
                    End Select

                    radiusSize.StartAngle = angleStart
                    radiusSize.EndAngle = angleEnd - angleStart

                    If WindowsetsShareVMulls(Windowset) Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If
                    If radiusSize.MullRadius > 0 Then
                        currentMull.SetShape(radiusSize)
                    Else
                        ' The window heights become Y coordinates here in the same way as in the
                        ' plain gothic top.
                        point.LeftHeight = point.LeftHeight + .StartY
                        point.RightHeight = point.RightHeight + .StartY
                        currentMull.SetShape(point)
                    End If
                    radiusSize = Nothing
                    point = Nothing

                Next
            End If
        End With
    End Sub
    Public Overridable Sub MullShapingEllipse(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose: Ellipse. 'radius' equals 'height'
        '
        'Assumptions: Mull wall 'radius' is equal to the width of the
        ' outside
        'of the frame.
        'Dimensioning: r = oa; sqrt((h-r+c+2(hr+ab));
        '================================================================
        With Windowset

            Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc
            Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
            Dim currentMull As Mull
            Dim newAngle As Double         'Angle of mull, not always the same as angleStart due to the mull profile
            Dim radiusSize As Mull.Radius
            Dim verticalOffset As Single

            If .Width > 0 And .Height > 0 Then
                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    radiusSize.XCenter = .StartX + (.Width / 2)
                    ' The top is shaped as a circular arc of the major radius, centred that far
                    ' below the top of the frame.
                    radiusSize.YCenter = .StartY + .Height - .Dimensions("Overall Frame Major Radius").Value
                    radiusSize.MullRadius = .Dimensions("Overall Frame Major Radius").Value
                    Select Case GetMullShapingPosition(currentMull, Windowset)
                        ' A middle mull shares the left formula, so it gets the arc height at its
                        ' right edge rather than the full Height.
                        Case MullShapingPosition.Middle, MullShapingPosition.Left
                            newAngle = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                            angleStart = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX) / radiusSize.MullRadius)
                            heightOffset = System.Math.Sqrt((radiusSize.MullRadius ^ 2) - (((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) ^ 2)) - (radiusSize.MullRadius - .Height)

                        Case MullShapingPosition.Right
                            newAngle = System.Math.Acos((currentMull.StartX + currentMull.Width - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                            angleStart = System.Math.Acos((currentMull.StartX - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                            heightOffset = System.Math.Sqrt((radiusSize.MullRadius ^ 2) - ((currentMull.StartX - .StartX - (.Width / 2)) ^ 2)) - (radiusSize.MullRadius - .Height)

                    End Select
                    radiusSize.StartAngle = newAngle
                    radiusSize.EndAngle = angleStart - newAngle

                    If WindowsetsShareVMulls(Windowset) = True Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If

                    currentMull.SetShape(radiusSize)

                Next
            End If
        End With
    End Sub
    Public Overridable Sub MullShapingEllipseAboveSpringline(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose: Ellipse.
        '
        'Assumptions: Mull wall radius is equal to the width of the outside
        'of the frame.
        'Dimensioning: r = oa; sqrt(h-r+c+2(hr+ab))
        '================================================================
        With Windowset

            Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc
            Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
            Dim currentMull As Mull
            Dim newAngle As Double     'Angle of mull, not always the same as angleStart due to the mull profile
            Dim radiusSize As Mull.Radius
            Dim verticalOffset As Single

            ' This variant also needs a positive short side.
            If .Width > 0 And .Height > 0 And .Dimensions("Overall Frame Short Side").Value > 0 Then


                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    radiusSize.XCenter = (.StartX + (.Width / 2))
                    radiusSize.YCenter = (.StartY + (.Height) - .Dimensions("Overall Frame Major Radius").Value)
                    radiusSize.MullRadius = .Dimensions("Overall Frame Major Radius").Value
                    Select Case GetMullShapingPosition(currentMull, Windowset)

                        Case MullShapingPosition.Middle, MullShapingPosition.Left
                            newAngle = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                            angleStart = PI - System.Math.Acos(((.StartX + (.Width / 2)) - currentMull.StartX) / radiusSize.MullRadius)
                            heightOffset = (System.Math.Sqrt((radiusSize.MullRadius ^ 2) - (((.StartX + (.Width / 2)) - currentMull.StartX - currentMull.Width) ^ 2)) - (radiusSize.MullRadius - .Height))

                        Case MullShapingPosition.Right
                            newAngle = System.Math.Acos((currentMull.StartX + currentMull.Width - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                            angleStart = System.Math.Acos((currentMull.StartX - .StartX - (.Width / 2)) / radiusSize.MullRadius)
                            heightOffset = (System.Math.Sqrt((radiusSize.MullRadius ^ 2) - ((currentMull.StartX - .StartX - (.Width / 2)) ^ 2)) - (radiusSize.MullRadius - .Height))
                    End Select
                    radiusSize.StartAngle = newAngle
                    radiusSize.EndAngle = angleStart - newAngle

                    If WindowsetsShareVMulls(Windowset) Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If
                    currentMull.SetShape(radiusSize)
                Next

            End If
        End With
    End Sub

    '6) 1/4 EyeBrow
    Public Overridable Sub MullShapingQuarterEyebrow(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose:Quarter eyebrow.
        '
        'Assumptions: Mull wall radius is equal to the width of the outside
        ' of the frame.
        'Dimensioning: r = oa; sqrt(w2+h2)/ha = sin 90-arcsin((sqrt(w2+h2)/2r);
        ' h = [r x cos(90-arcsin(sqrt(w2+h2)/2r))]x2-b; oc =rx(sin(90-arcsin((sqrt(w2+h2)/2r))))
        '================================================================
        With Windowset
            If .Width > 0 And .Height > 0 Then
                Dim angleOverallStart As Double         'Angle from the spine of the frame in a diagonal line to the
                Dim angleOverallEnd As Double         'Angle drawn around until the end of the arc 
                Dim angleOverall As Double
                Dim xPosition As Double         'Offset in the X direction that was caused by drawing the arc
                Dim yPosition As Double         'Offset in the Y direction that was caused by drawing the arc
                angleOverallStart = Math.Atan((.Width) / .Height)
                ' This is the same construction as the gothic top, but over the full width,
                ' because the chord runs from the low bottom corner to the top of the high side.
                ' Example: Width 24, Height 24 and radius 30 give xPosition 5.50 and yPosition
                ' 5.49.
                angleOverallEnd = PI / 2 - Math.Asin(Math.Sqrt(((.Width ^ 2) + (.Height ^ 2))) / 2 / (.Dimensions("Overall Frame Radius").Value))
                angleOverall = angleOverallEnd - angleOverallStart
                xPosition = (.Dimensions("Overall Frame Radius").Value) * (Math.Sin(angleOverall))
                yPosition = ((.Dimensions("Overall Frame Radius").Value) * (Math.Cos(angleOverall)) - (.Height))
                Dim currentMull As Mull
                Dim newAngle As Double      'Angle of mull, not always the same as angleStart due to the mull profile
                Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
                Dim radiusSize As Mull.Radius
                Dim verticalOffset As Single
                Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc

                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    radiusSize.YCenter = .StartY - yPosition
                    radiusSize.MullRadius = .Dimensions("Overall Frame Radius").Value
                    If .Facing = FacingTypes.Left Then
                        ' Facing Left puts the high side at the right edge. The centre sits
                        ' xPosition right of the frame, and the circle passes through the top of
                        ' the right edge and the bottom-left corner.
                        radiusSize.XCenter = (.StartX + .Width) + xPosition
                        newAngle = System.Math.Acos((currentMull.StartX + currentMull.Width - radiusSize.XCenter) / radiusSize.MullRadius)
                        angleStart = System.Math.Acos((currentMull.StartX - radiusSize.XCenter) / radiusSize.MullRadius)
                        ' This is the distance from the centre to the mull's right edge, which is
                        ' the taller edge for this facing.
                        heightOffset = (Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((xPosition + (.StartX + .Width - currentMull.StartX - currentMull.Width)) ^ 2)))) - (yPosition)
                    Else
                        ' For the other facing the high side is the left edge, so the centre sits
                        ' xPosition left of the frame.
                        radiusSize.XCenter = (.StartX) - (xPosition)
                        newAngle = PI - System.Math.Acos(((radiusSize.XCenter) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                        angleStart = PI - System.Math.Acos(((radiusSize.XCenter) - currentMull.StartX) / radiusSize.MullRadius)
                        ' This is the distance from the centre to the mull's left edge, which is
                        ' the taller edge for this facing.
                        heightOffset = (Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((xPosition + ((currentMull.StartX) - (.StartX))) ^ 2)))) - (yPosition)
                    End If

                    radiusSize.StartAngle = newAngle
                    radiusSize.EndAngle = angleStart - newAngle

                    If WindowsetsShareVMulls(Windowset) = True Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If
                    currentMull.SetShape(radiusSize)
                Next
            End If
        End With
    End Sub
    Public Overridable Sub MullShapingQuarterEyebrowAboveSpringline(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose:Quarter eyebrow.
        '
        'Assumptions: Mull wall radius is equal to the width of the outside
        ' of the frame.
        'Dimensioning: r = oa; sqrt(w2+h2)/ha = sin 90-arcsin((sqrt(w2+h2)/2r);
        ' h = [r x cos(90-arcsin(sqrt(w2+h2)/2r))]x2-b; oc =rx(sin(90-arcsin((sqrt(w2+h2)/2r))))
        '================================================================
        With Windowset
            ' Unlike the plain quarter eyebrow, this variant also needs a positive short side.
            If .Width > 0 And .Height > 0 AndAlso .Dimensions.GetDimensionValue("Overall Frame Short Side") > 0 Then
                Dim angleOverallStart As Double         'Angle from the spine of the frame in a diagonal line to the
                Dim angleOverallEnd As Double         'Angle drawn around until the end of the arc
                Dim angleOverall As Double
                Dim xPosition As Double         'Offset in the X direction that was caused by drawing the arc
                Dim yPosition As Double         'Offset in the Y direction that was caused by drawing the arc
                angleOverallStart = Math.Atan((.Width) / (.Height - .Dimensions("Overall Frame Short Side").Value))
                ' The chord runs from the top of the low-side leg to the top of the high side, so
                ' the rise is Height minus the short side. yPosition below still subtracts the
                ' full Height.
                angleOverallEnd = PI / 2 - Math.Asin(Math.Sqrt(((.Width ^ 2) + ((.Height - .Dimensions("Overall Frame Short Side").Value) ^ 2))) / 2 / (.Dimensions("Overall Frame Radius").Value))
                angleOverall = angleOverallEnd - angleOverallStart
                xPosition = (.Dimensions("Overall Frame Radius").Value) * (Math.Sin(angleOverall))
                yPosition = ((.Dimensions("Overall Frame Radius").Value) * (Math.Cos(angleOverall)) - (.Height))
                Dim currentMull As Mull
                Dim newAngle As Double        'Angle of mull, not always the same as angleStart due to the mull profile
                Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
                Dim radiusSize As Mull.Radius
                Dim verticalOffset As Single
                Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc

                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    radiusSize.YCenter = .StartY - yPosition
                    radiusSize.MullRadius = .Dimensions("Overall Frame Radius").Value
                    If .Facing = FacingTypes.Left Then
                        radiusSize.XCenter = (.StartX + .Width) + xPosition
                        newAngle = System.Math.Acos((currentMull.StartX + currentMull.Width - radiusSize.XCenter) / radiusSize.MullRadius)
                        angleStart = System.Math.Acos((currentMull.StartX - radiusSize.XCenter) / radiusSize.MullRadius)
                        heightOffset = (Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((xPosition + (.StartX + .Width - currentMull.StartX - currentMull.Width)) ^ 2)))) - (yPosition)
                    Else
                        radiusSize.XCenter = (.StartX) - (xPosition)
                        newAngle = PI - System.Math.Acos(((radiusSize.XCenter) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                        angleStart = PI - System.Math.Acos(((radiusSize.XCenter) - currentMull.StartX) / radiusSize.MullRadius)
                        heightOffset = (Math.Sqrt(((radiusSize.MullRadius ^ 2) - ((xPosition + ((currentMull.StartX) - (.StartX))) ^ 2)))) - (yPosition)
                    End If

                    radiusSize.StartAngle = newAngle
                    radiusSize.EndAngle = angleStart - newAngle

                    If WindowsetsShareVMulls(Windowset) Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If
                    currentMull.SetShape(radiusSize)
                Next
            End If
        End With
    End Sub
    Public Overridable Sub MullShapingQuarterRound(ByVal Windowset As AWindowset)
        '================================================================
        'Purpose: 1/4 round. Radius equals height.
        '
        'Assumptions: Mull wall radius is equal to the width of the outside
        'of the frame.
        'Dimensioning: sqrt(w2+b2)
        '================================================================
        With Windowset
            If .Width > 0 And .Height > 0 Then
                Dim angleStart As Double            'Angle from the spine of the frame around until the end of the arc
                Dim heightOffset As Single   'Initial height (before multiplying by the angle) for the arc
                Dim currentMull As Mull
                Dim newAngle As Double         'Angle of mull, not always the same as angleStart due to the mull profile
                Dim radiusSize As Mull.Radius
                Dim verticalOffset As Single

                For Each currentMull In .mulls
                    radiusSize = New Mull.Radius
                    If .Facing = FacingTypes.Left Then
                        ' Facing Left puts the centre at the bottom-right corner; the other facing
                        ' uses the bottom-left corner.
                        radiusSize.XCenter = (.StartX + .Width)
                        radiusSize.YCenter = .StartY
                        ' The radius is the width, and Height plays no part in the arc or in the
                        ' mull heights.
                        radiusSize.MullRadius = .Width

                        newAngle = System.Math.Acos(((currentMull.StartX + currentMull.Width) - radiusSize.XCenter) / radiusSize.MullRadius)
                        angleStart = System.Math.Acos((currentMull.StartX - radiusSize.XCenter) / radiusSize.MullRadius)
                        heightOffset = System.Math.Sqrt((radiusSize.MullRadius ^ 2) - ((radiusSize.XCenter - currentMull.StartX - currentMull.Width) ^ 2))
                    Else 'Right
                        radiusSize.XCenter = .StartX
                        radiusSize.YCenter = .StartY
                        radiusSize.MullRadius = .Width
                        newAngle = PI - System.Math.Acos(((radiusSize.XCenter) - currentMull.StartX - currentMull.Width) / radiusSize.MullRadius)
                        angleStart = PI - System.Math.Acos(((radiusSize.XCenter) - currentMull.StartX) / radiusSize.MullRadius)
                        ' The height is taken at the mull's left edge, the edge nearer the centre
                        ' and so the taller one. Example: Width 30 and a mull 18 from StartX give
                        ' sqrt(900 - 324) = 24.
                        heightOffset = System.Math.Sqrt((radiusSize.MullRadius ^ 2) - (currentMull.StartX - .StartX) ^ 2)
                    End If
                    radiusSize.StartAngle = newAngle
                    radiusSize.EndAngle = angleStart - newAngle

                    If WindowsetsShareVMulls(Windowset) Then
                        verticalOffset = .StartY - currentMull.StartY
                        currentMull.Height = heightOffset + verticalOffset
                    Else
                        currentMull.Height = heightOffset
                    End If

                    currentMull.SetShape(radiusSize)
                Next
            End If
        End With
    End Sub

#End Region

End Class
