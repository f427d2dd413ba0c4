Option Explicit On
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports System.Collections.Generic

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary


#Region "Mull Shaping methods and helpers"

    ''' <summary>
    ''' Mull Shaping for simple Quarter Round above spingline (Radius top at end points = 0).
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingQuarterRoundAboveSpringline(ByVal Windowset As AWindowset)
        If Windowset.Width <= 0 Or Windowset.Height <= 0 Then
            Exit Sub
        End If

        For Each CurrentMull As Mull In windowset.mulls
            Dim RoundRadius As Mull.Radius = New Mull.Radius

            Dim StartDegree As Double            'in Radians
            Dim EndDegree As Double      'in Radians
            Dim MullOffset As Single    'Offset to account for vertical height difference between         

            If (Windowset.Facing = 0) Then
                RoundRadius.XCenter = windowset.StartX + windowset.Width 'Centered on upper right with START swep
                RoundRadius.YCenter = windowset.StartY + windowset.Dimensions("Overall Frame Short Side").Value
                RoundRadius.MullRadius = windowset.Width

                ' The Acos argument must stay within -1 to 1, so the mull has to lie inside
                ' the frame width. Math.Acos returns NaN outside that range, and the NaN would
                ' flow into the shape. With the centre on the right edge, results fall between
                ' pi/2 and pi.
                StartDegree = Math.Acos((CurrentMull.StartX + CurrentMull.Width - RoundRadius.XCenter) / RoundRadius.MullRadius)
                EndDegree = Math.Acos((CurrentMull.StartX - RoundRadius.XCenter) / RoundRadius.MullRadius)

                ' The height is the circle rise at the mull's right edge, measured from the
                ' circle centre, plus the short side. With radius 40, a right edge 12 from the
                ' centre and a short side of 20, that is sqrt(1600 - 144) + 20 = 58.16.
                MullOffset = Math.Sqrt(RoundRadius.MullRadius ^ 2 - (RoundRadius.XCenter - CurrentMull.StartX - CurrentMull.Width) ^ 2) + windowset.Dimensions("Overall Frame Short Side").Value
            Else 'Assume Right is done
                RoundRadius.XCenter = windowset.StartX 'Centered on upper left with END swep
                RoundRadius.YCenter = windowset.StartY + windowset.Dimensions("Overall Frame Short Side").Value
                RoundRadius.MullRadius = windowset.Width

                ' The centre sits on the left edge, so the ratio is negative and pi minus Acos
                ' gives angles between 0 and pi/2. For a 40 wide frame with a mull from 10 to
                ' 12, the start is pi - acos(-0.3) = 1.266 rad and the end is pi - acos(-0.25)
                ' = 1.318 rad.
                StartDegree = Math.PI - Math.Acos((RoundRadius.XCenter - CurrentMull.StartX - CurrentMull.Width) / RoundRadius.MullRadius)
                EndDegree = Math.PI - Math.Acos((RoundRadius.XCenter - CurrentMull.StartX) / RoundRadius.MullRadius)

                MullOffset = Math.Sqrt(RoundRadius.MullRadius ^ 2 - (CurrentMull.StartX - windowset.StartX) ^ 2) + windowset.Dimensions("Overall Frame Short Side").Value

            End If

            RoundRadius.StartAngle = StartDegree
            ' EndAngle receives the sweep (End minus Start), not an absolute end angle. With a
            ' 40 wide frame and a mull from 10 to 12 facing 0, the start is acos(-0.7) = 2.346
            ' rad, the end is acos(-0.75) = 2.419 rad, and the value stored is 0.073 rad.
            RoundRadius.EndAngle = EndDegree - StartDegree

            'This is done to extend the height to account for differences in vertical position of a mulled product 
            If WindowsetsShareVMulls(Windowset) Then
                ' When windowsets share vertical mulls, the difference in StartY is added so
                ' the mull still reaches the shaped top from its own start.
                Dim yMullOffset As Single = windowset.StartY - CurrentMull.StartY
                CurrentMull.Height = MullOffset + yMullOffset
            Else
                CurrentMull.Height = MullOffset
            End If

            CurrentMull.SetShape(RoundRadius)
        Next
    End Sub

    ''' <summary>
    ''' Mull Shaping for simple Isosceles Triangle (Midpoint only).
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingIsoscelesTriangle(ByVal Windowset As AWindowset)
        Dim currentMull As Mull

        'Bail out unless we have the necessary data.
        If Windowset.Dimensions("Overall Frame Width").Value <= 0 Or Windowset.Dimensions("Overall Frame Height").Value <= 0 Then
            Exit Sub
        End If

        Dim TriangleSlope As Single
        ' The slope is the rise over half the width, because the apex is at the centre. Height
        ' 30 and width 60 give 1.
        TriangleSlope = Windowset.Dimensions("Overall Frame Height").Value / (Windowset.Dimensions("Overall Frame Width").Value / 2)

        For Each currentMull In Windowset.mulls
            Dim currentMullHeight As Single
            Dim currentMullOffset As Single


            Select Case GetMullShapingPosition(currentMull, Windowset)
                Case MullShapingPosition.Middle
                    Dim TipPoints As Mull.PointTop = New Mull.PointTop
                    TipPoints.Width = currentMull.Width
                    TipPoints.LeftHeight = Windowset.Height - (currentMull.Width / 2 * TriangleSlope)
                    TipPoints.RightHeight = TipPoints.LeftHeight
                    'This is needed in case of a mulled product has a different overall height. 
                    currentMullHeight = TipPoints.LeftHeight
                    ' This brings the mull height back to the full Windowset.Height. For
                    ' example, height 30, width 60 (slope 1) and a 4 wide mull give tip
                    ' heights of 28 and a mull height of 30.
                    currentMullHeight = TipPoints.LeftHeight + (currentMull.Width / 2 * TriangleSlope)

                    If WindowsetsShareVMulls(Windowset) Then
                        currentMullOffset = Windowset.StartY - currentMull.StartY
                        currentMull.Height = currentMullHeight + currentMullOffset
                    Else
                        currentMull.Height = currentMullHeight
                    End If

                    ' StartY is added only after the mull height is taken, so Height stays
                    ' relative to the windowset while the tip points are placed in absolute
                    ' position.
                    TipPoints.LeftHeight += Windowset.StartY 'Corrects for mulled product that does not start at 0
                    TipPoints.RightHeight += Windowset.StartY 'Corrects for mulled product that does not start at 0
                    currentMull.SetShape(TipPoints)

                Case MullShapingPosition.Left
                    Dim ShapeSlope As Mull.Slope = New Mull.Slope
                    ShapeSlope.Facing = FacingTypes.Left
                    ' On the left side, the heights grow with distance from the frame's left
                    ' edge. A mull at 10 with width 2 and slope 1 gets a short side of 10 and
                    ' a tall side of 12.
                    ShapeSlope.ShortSide = (currentMull.StartX - Windowset.StartX) * TriangleSlope
                    ShapeSlope.TallSide = ShapeSlope.ShortSide + currentMull.Width * TriangleSlope

                    If WindowsetsShareVMulls(Windowset) Then
                        currentMullOffset = Windowset.StartY - currentMull.StartY
                        ShapeSlope.TallSide += currentMullOffset
                        ShapeSlope.ShortSide += currentMullOffset
                    End If
                    currentMull.Height = ShapeSlope.TallSide

                    currentMull.SetShape(ShapeSlope)

                Case MullShapingPosition.Right
                    Dim ShapeSlope As Mull.Slope = New Mull.Slope
                    ShapeSlope.Facing = FacingTypes.Right
                    ' On the right side, the tall side is measured from the frame's right edge
                    ' back to the mull's start, and the short side is the mull's far edge.
                    ShapeSlope.TallSide = (windowset.StartX + windowset.Width - currentMull.StartX) * TriangleSlope
                    ShapeSlope.ShortSide = ShapeSlope.TallSide - currentMull.Width * TriangleSlope

                    If WindowsetsShareVMulls(Windowset) Then
                        currentMullOffset = Windowset.StartY - currentMull.StartY
                        ShapeSlope.TallSide += currentMullOffset
                        ShapeSlope.ShortSide += currentMullOffset
                    End If
                    currentMull.Height = ShapeSlope.TallSide

                    currentMull.SetShape(ShapeSlope)

            End Select

        Next 'Mull

    End Sub

    ''' <summary>
    ''' Mull Shaping for simple Pentagon.
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingPentagon(ByVal Windowset As AWindowset)
        Dim currentMull As Mull

        'Bail out unless we have the necessary data.
        If Windowset.Dimensions("Overall Frame Width").Value <= 0 Or Windowset.Dimensions("Overall Frame Height").Value <= 0 Or Windowset.Dimensions("Overall Frame Short Side").Value <= 0 Then
            Exit Sub
        End If

        Dim TriangleSlope As Single
        ' The pentagon slope rises from the short side to the full height over half the width.
        ' Height 50, short side 30 and width 80 give 0.5.
        TriangleSlope = (Windowset.Dimensions("Overall Frame Height").Value - Windowset.Dimensions("Overall Frame Short Side").Value) / (Windowset.Dimensions("Overall Frame Width").Value / 2)

        For Each currentMull In Windowset.mulls
            Dim currentMullHeight As Single
            Dim currentMullOffset As Single
            Select Case GetMullShapingPosition(currentMull, Windowset)
                Case MullShapingPosition.Middle
                    Dim TipPoints As Mull.PointTop = New Mull.PointTop
                    TipPoints.Width = currentMull.Width
                    TipPoints.LeftHeight = Windowset.Height - (currentMull.Width / 2 * TriangleSlope)
                    TipPoints.RightHeight = TipPoints.LeftHeight

                    'This is needed in case of a mulled product has a different overall height. 
                    currentMullHeight = TipPoints.LeftHeight
                    currentMullHeight = TipPoints.LeftHeight + (currentMull.Width / 2 * TriangleSlope)

                    If WindowsetsShareVMulls(Windowset) Then
                        currentMullOffset = Windowset.StartY - currentMull.StartY
                        currentMull.Height = currentMullHeight + currentMullOffset
                    Else
                        currentMull.Height = currentMullHeight
                    End If

                    TipPoints.LeftHeight += Windowset.StartY 'Corrects for mulled product that does not start at 0
                    TipPoints.RightHeight += Windowset.StartY 'Corrects for mulled product that does not start at 0
                    currentMull.SetShape(TipPoints)

                Case MullShapingPosition.Left
                    Dim ShapeSlope As Mull.Slope = New Mull.Slope
                    ShapeSlope.Facing = FacingTypes.Left
                    ' Heights start at the short side rather than zero. A left mull 20 in,
                    ' with width 2, gets 30 + 10 = 40 and 41.
                    ShapeSlope.ShortSide = windowset.Dimensions("Overall Frame Short Side").Value + (currentMull.StartX - Windowset.StartX) * TriangleSlope
                    ShapeSlope.TallSide = ShapeSlope.ShortSide + currentMull.Width * TriangleSlope

                    'This is done to extend the height to account for differences in vertical position of a mulled product 
                    If WindowsetsShareVMulls(Windowset) Then
                        currentMullOffset = Windowset.StartY - currentMull.StartY
                        ShapeSlope.TallSide += currentMullOffset
                        ShapeSlope.ShortSide += currentMullOffset
                    End If
                    currentMull.Height = ShapeSlope.TallSide

                    currentMull.SetShape(ShapeSlope)

                Case MullShapingPosition.Right
                    Dim ShapeSlope As Mull.Slope = New Mull.Slope
                    ShapeSlope.Facing = FacingTypes.Right
                    ShapeSlope.TallSide = windowset.Dimensions("Overall Frame Short Side").Value + (windowset.StartX + windowset.Width - currentMull.StartX) * TriangleSlope
                    ShapeSlope.ShortSide = ShapeSlope.TallSide - currentMull.Width * TriangleSlope

                    'This is done to extend the height to account for differences in vertical position of a mulled product 
                    If WindowsetsShareVMulls(Windowset) Then
                        currentMullOffset = Windowset.StartY - currentMull.StartY
                        ShapeSlope.TallSide += currentMullOffset
                        ShapeSlope.ShortSide += currentMullOffset
                    End If
                    currentMull.Height = ShapeSlope.TallSide

                    currentMull.SetShape(ShapeSlope)

            End Select

        Next 'Mull

    End Sub
    ''' <summary>
    ''' Mull Shaping for simple Trapezoid.
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingTrapezoid(ByVal Windowset As AWindowset)
        Dim currentMull As Mull

        'Bail out unless we have the necessary data.
        If Windowset.Dimensions("Overall Frame Width").Value <= 0 Or Windowset.Dimensions("Overall Frame Height").Value <= 0 Or Windowset.Dimensions("Overall Frame Short Side").Value <= 0 Then
            Exit Sub
        End If

        Dim shortSide As Single = Windowset.Dimensions("Overall Frame Short Side").Value

        Dim trapezoidSlope As Single
        ' The trapezoid slopes across the full width, not half. Height 50, short side 30 and
        ' width 40 give 0.5.
        trapezoidSlope = (Windowset.Dimensions("Overall Frame Height").Value - Windowset.Dimensions("Overall Frame Short Side").Value) / (Windowset.Dimensions("Overall Frame Width").Value)

        For Each currentMull In Windowset.mulls
            Dim shapeSlope As Mull.Slope = New Mull.Slope
            shapeSlope.Facing = windowset.Facing
            ' Facing picks which edge the distance is measured from. Left-facing at 10 with
            ' width 2 gives 35 and 36. Right-facing gives a tall side of 30 + 30 * 0.5 = 45
            ' and a short side of 44.
            If Windowset.Facing = FacingTypes.Left Then
                shapeSlope.ShortSide = shortSide + (currentMull.StartX - Windowset.StartX) * trapezoidSlope
                shapeSlope.TallSide = shapeSlope.ShortSide + currentMull.Width * trapezoidSlope
            Else
                shapeSlope.TallSide = shortSide + (Windowset.StartX + Windowset.Width - currentMull.StartX) * trapezoidSlope
                shapeSlope.ShortSide = shapeSlope.TallSide - currentMull.Width * trapezoidSlope
            End If
            If WindowsetsShareVMulls(Windowset) Then
                Dim currentMullOffset As Single = Windowset.StartY - currentMull.StartY
                shapeSlope.TallSide += currentMullOffset
                shapeSlope.ShortSide += currentMullOffset
            End If

            currentMull.Height = shapeSlope.TallSide
            currentMull.SetShape(shapeSlope)
        Next
    End Sub
    ''' <summary>
    ''' Mull Shaping for simple Right Triangle.
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingRightTriangle(ByVal Windowset As AWindowset)
        Dim currentMull As Mull

        'Bail out unless we have the necessary data.
        If Windowset.Width <= 0 Or Windowset.Height <= 0 Then
            Exit Sub
        End If

        Dim shortSide As Single = "0"

        Dim trapezoidSlope As Single
        ' With a short side of zero, the slope is Height / Width and heights rise from zero at
        ' the low edge.
        trapezoidSlope = (Windowset.Height - shortSide) / (Windowset.Width)

        For Each currentMull In Windowset.mulls
            Dim shapeSlope As Mull.Slope = New Mull.Slope
            shapeSlope.Facing = windowset.Facing
            If Windowset.Facing = FacingTypes.Left Then
                shapeSlope.ShortSide = shortSide + (currentMull.StartX - Windowset.StartX) * trapezoidSlope
                shapeSlope.TallSide = shapeSlope.ShortSide + currentMull.Width * trapezoidSlope
            Else
                shapeSlope.TallSide = shortSide + (Windowset.StartX + Windowset.Width - currentMull.StartX) * trapezoidSlope
                shapeSlope.ShortSide = shapeSlope.TallSide - currentMull.Width * trapezoidSlope
            End If
            If WindowsetsShareVMulls(Windowset) Then
                Dim currentMullOffset As Single = Windowset.StartY - currentMull.StartY
                shapeSlope.TallSide += currentMullOffset
                shapeSlope.ShortSide += currentMullOffset
            End If

            currentMull.Height = shapeSlope.TallSide
            currentMull.SetShape(shapeSlope)
        Next
    End Sub
    ''' <summary>
    ''' Mull Shaping for simple Clipped Right Triangle.
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingClippedRightTriangle(ByVal Windowset As AWindowset)
        Dim currentMull As Mull

        'Bail out unless we have the necessary data.
        If Windowset.Dimensions("Overall Frame Width").Value <= 0 Or Windowset.Dimensions("Overall Frame Height").Value <= 0 Or Windowset.Dimensions("Overall Frame Head Length").Value <= 0 Then
            Exit Sub
        End If

        Dim shortSide As Single = "0"

        Dim trapezoidSlope As Single
        ' The slope rises over only the width minus the head length. With a head length equal
        ' to the width, the Single division gives Infinity rather than an exception.
        trapezoidSlope = (Windowset.Dimensions("Overall Frame Height").Value) / (Windowset.Dimensions("Overall Frame Width").Value - Windowset.Dimensions("Overall Frame Head Length").Value)
        For Each currentMull In Windowset.mulls
            Dim shapeSlope As Mull.Slope = New Mull.Slope
            ' The offset is computed before the branch because both the flat and the sloped
            ' outcome need it.
            Dim currentMullOffset As Single = 0
            If WindowsetsShareVMulls(Windowset) Then
                currentMullOffset = Windowset.StartY - currentMull.StartY
            End If
            shapeSlope.Facing = windowset.Facing
            If Windowset.Facing = FacingTypes.Left Then
                shapeSlope.ShortSide = shortSide + (currentMull.StartX - Windowset.StartX) * trapezoidSlope
                shapeSlope.TallSide = shapeSlope.ShortSide + currentMull.Width * trapezoidSlope
            Else
                shapeSlope.TallSide = shortSide + (Windowset.StartX + Windowset.Width - currentMull.StartX) * trapezoidSlope
                shapeSlope.ShortSide = shapeSlope.TallSide - currentMull.Width * trapezoidSlope
            End If
            'NOTE: This is tricky. This means that the mull must NOT use the top only method to get the opening, but the bottom logic must still work
            'which SHOULD be a fractional opening, but due to the way we were handling the setting of the mulls to workaround a bad solution for flashing,
            'the bottom was not respecting the slope
            If shapeSlope.TallSide > Windowset.Height Then
                currentMull.SetShape(Nothing)
                currentMull.Height = Windowset.Height + currentMullOffset
            Else
                shapeSlope.TallSide += currentMullOffset
                shapeSlope.ShortSide += currentMullOffset
                currentMull.Height = shapeSlope.TallSide
                currentMull.SetShape(shapeSlope)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mull Shaping for simple Single Clipped Corner.
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingClipCorner(ByVal Windowset As AWindowset)
        Dim currentMull As Mull

        'Bail out unless we have the necessary data.
        If Windowset.Dimensions("Overall Frame Width").Value <= 0 Or Windowset.Dimensions("Overall Frame Height").Value <= 0 Or Windowset.Dimensions("Overall Frame Short Side").Value <= 0 Or Windowset.Dimensions("Overall Frame Head Length").Value <= 0 Then
            Exit Sub
        End If

        Dim shortSide As Single = Windowset.Dimensions("Overall Frame Short Side").Value

        Dim trapezoidSlope As Single
        ' The slope covers the width left after the head length, starting from the short side.
        ' Height 50, short side 30, width 60 and head 20 give 20 / 40 = 0.5.
        trapezoidSlope = (Windowset.Dimensions("Overall Frame Height").Value - Windowset.Dimensions("Overall Frame Short Side").Value) / (Windowset.Dimensions("Overall Frame Width").Value - Windowset.Dimensions("Overall Frame Head Length").Value)
        For Each currentMull In Windowset.mulls
            Dim currentMullOffset As Single = 0
            If WindowsetsShareVMulls(Windowset) Then
                currentMullOffset = Windowset.StartY - currentMull.StartY
            End If
            Dim shapeSlope As Mull.Slope = New Mull.Slope
            shapeSlope.Facing = windowset.Facing
            If Windowset.Facing = FacingTypes.Left Then
                shapeSlope.ShortSide = shortSide + (currentMull.StartX - Windowset.StartX) * trapezoidSlope
                shapeSlope.TallSide = shapeSlope.ShortSide + currentMull.Width * trapezoidSlope
            Else
                shapeSlope.TallSide = shortSide + (Windowset.StartX + Windowset.Width - currentMull.StartX) * trapezoidSlope
                shapeSlope.ShortSide = shapeSlope.TallSide - currentMull.Width * trapezoidSlope
            End If
            'NOTE: This is tricky. This means that the mull must NOT use the top only method to get the opening, but the bottom logic must still work
            'which SHOULD be a fractional opening, but due to the way we were handling the setting of the mulls to workaround a bad solution for flashing,
            'the bottom was not respecting the slope
            If shapeSlope.TallSide > Windowset.Height Then
                currentMull.SetShape(Nothing)
                currentMull.Height = Windowset.Height + currentMullOffset
            Else
                shapeSlope.TallSide += currentMullOffset
                shapeSlope.ShortSide += currentMullOffset
                currentMull.Height = shapeSlope.TallSide
                currentMull.SetShape(shapeSlope)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mull Shaping for simple Double Clipped Corner.
    ''' </summary>
    ''' <param name="Windowset">Asent Windowset object</param>
    ''' <remarks>This method will only set the top shape of Mull if needed,
    ''' and will not modify the Windows.</remarks>
    Public Overridable Sub MullShapingDoubleClipCorner(ByVal Windowset As AWindowset)

    End Sub

    ''' <summary>
    ''' Only mulls with MullOrientation Horizontal are classified. Any other orientation, or a
    ''' null argument, returns the default value of MullShapingPosition.
    ''' </summary>
    Private Function GetMullShapingPosition(ByVal oMull As Mull, ByVal windowset As AWindowset) As MullShapingPosition
        Dim mullShapingPosition As MullShapingPosition
        If Not oMull Is Nothing AndAlso Not windowset Is Nothing Then
            Dim oMullOrientation As MullOrientations = oMull.MullOrientation

            Dim WindowsetCenter As Single
            Dim oWindow As AWindow
            If oMullOrientation = MullOrientations.Horizontal Then
                WindowsetCenter = windowset.Width / 2.0! + windowset.StartX
                ' The sentinels mean that when a mull has no left windows, the left test
                ' always passes. When it has no right windows, the right extreme stays at
                ' Single.MaxValue, so the mull then lands in Middle.
                Dim LeftMostRightSide As Single = Single.MinValue
                Dim RightMostLeftSide As Single = Single.MaxValue
                For Each oWindow In oMull.LeftWindows
                    LeftMostRightSide = Math.Max(oWindow.StartX + oWindow.Width, LeftMostRightSide)
                Next

                For Each oWindow In oMull.RightWindows
                    RightMostLeftSide = Math.Min(oWindow.StartX, RightMostLeftSide)
                Next

                ' Middle needs the left windows to end at or before the centre and the right
                ' windows to start at or after it. Left and Right use strict comparisons. Any
                ' other combination, such as windows straddling the centre or one extreme
                ' exactly on it, falls through to the default value.
                If LeftMostRightSide <= WindowsetCenter AndAlso RightMostLeftSide >= WindowsetCenter Then
                    mullShapingPosition = MullShapingPosition.Middle
                ElseIf LeftMostRightSide < WindowsetCenter AndAlso RightMostLeftSide < WindowsetCenter Then
                    mullShapingPosition = MullShapingPosition.Left
                ElseIf LeftMostRightSide > WindowsetCenter AndAlso RightMostLeftSide > WindowsetCenter Then
                    mullShapingPosition = MullShapingPosition.Right
                End If
            End If
        End If
        Return mullShapingPosition
    End Function

#End Region

    Public Sub StandardProductTypeFillWindowsLogic(ByVal windowset As AWindowset)
        Dim sFillMethod As String = windowset.ProductType.ToString()
        Dim args() As Object = {windowset}
        ' The method is found by name ("Fill" plus the product type) on the runtime type, so
        ' subclasses supply the handlers. It must be a public instance method that takes one
        ' AWindowset. A missing name does nothing, and overloads with the same name make
        ' GetMethod throw AmbiguousMatchException.
        Dim oMethodInfo As Reflection.MethodInfo = Me.GetType().GetMethod("Fill" & sFillMethod.ToString())
        If Not IsNothing(oMethodInfo) Then
            ' Exceptions thrown inside the invoked method come back wrapped in
            ' TargetInvocationException.
            oMethodInfo.Invoke(Me, args)
        End If
    End Sub

    Public Sub StandardParametricDimensionChangeLogic(ByVal newDimension As Dimension, ByVal oldDimension As Dimension, ByVal windowset As AWindowset)
        'walk windows
        For Each win As AWindow In windowset.Windows
            Dim di As DrawingInformation = New DrawingInformation()
            ' Only the first window whose cached drawing info is a MultiPanelDoor is handled,
            ' and its pocket count applies to the whole windowset. Windows without cached info
            ' are skipped.
            If (SharedLibrary.TryGetDrawingInfoCache(SharedLibrary.GetMainWindow(win), di)) Then
                If (di.ParametricName = "MultiPanelDoor") Then
                    DimensionChangeLogicGenericMultiPanelDoor(newDimension, oldDimension, windowset, win)
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ' ####################################################################

    Public Sub StandardParametricFillWindowsLogic(ByVal windowset As AWindowset)
        'walk windows
        For Each win As AWindow In windowset.Windows
            Dim di As DrawingInformation = New DrawingInformation()
            If (SharedLibrary.TryGetDrawingInfoCache(SharedLibrary.GetMainWindow(win), di)) Then
                If (di.ParametricName = "MultiPanelDoor") Then
                    FillMultiPanelDoorGeneric(windowset, win)
                    Exit Sub
                End If
            End If
        Next
    End Sub

    Public Sub StandardProductTypeDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        Dim sProductType As String = windowset.ProductType.ToString()
        Dim args() As Object = {NewDimension, OldDimension, windowset}
        ' This dispatches the same way to "DimensionChangeLogic" plus the product type. The
        ' target must take (Dimension, Dimension, AWindowset) in that order.
        Dim oMethodInfo As Reflection.MethodInfo = Me.GetType().GetMethod("DimensionChangeLogic" & sProductType.ToString())
        If Not IsNothing(oMethodInfo) Then
            oMethodInfo.Invoke(Me, args)
        End If
    End Sub

    Public Overridable Sub DimensionChangeLogicPocketDoor(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
    End Sub

    Public Overridable Sub DimensionChangeLogicDoublePocketDoor(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
    End Sub

    Public Overridable Sub DimensionChangeLogicMultiSlidingDoor(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
    End Sub

    Public Overridable Sub DimensionChangeLogicMultiBiFoldDoor(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
    End Sub

    ''' <summary>
    ''' Dimension Change logic for multiple windows with a single pocket per window
    ''' </summary>
    ''' <param name="NewDimension">The dimension that triggerd this.</param>
    ''' <param name="OldDimension">The dimension that was previously touched and caused changes.</param>
    ''' <param name="windowset">The windowset to be formatted.</param>
    ''' <remarks>
    ''' Calculations:  Overall Track Length = Overall Frame Width + (Pocket Length * number of pockets)
    ''' </remarks>
    Public Sub DimensionChangeSharedPocketLogic(ByVal numberOfPockets As Integer, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        ' Only one or two pockets are supported. Any other count leaves both dimensions
        ' unchanged.
        If numberOfPockets < 1 OrElse numberOfPockets > 2 Then Exit Sub
        'Basic Sizing.  More complex sizing scenarios will require overrides.
        Dim dimPocketLength As WeltaRia.Dimension = windowset.Dimensions("Pocket Length")
        Dim dimOverallTrackLength As WeltaRia.Dimension = windowset.Dimensions("Overall Track Length")
        Select Case NewDimension.BackendName
            Case "Overall Track Length"
                If Not dimPocketLength Is Nothing Then
                    ' Example: a track of 100, a width of 72 and 2 pockets give a pocket
                    ' length of (100 - 72) / 2 = 14.
                    dimPocketLength.Value = (NewDimension.Value - windowset.Width) / numberOfPockets
                End If
            Case "Overall Frame Width"
                'Typically we will adjust the Overall Track Length, but when pocket length is -1, we will want to look at the child window sub units to see what moves.
                'Note that this is assumming that the child sub units moved and the windowset auto resized to that size....
                If Not dimPocketLength Is Nothing AndAlso Not dimOverallTrackLength Is Nothing Then
                    ' A negative value marks a dimension as automatic. When only the pocket is
                    ' automatic, the track change is replayed so the fixed track length drives
                    ' the pocket length.
                    If dimPocketLength.Value < 0 AndAlso dimOverallTrackLength.Value > 0 Then
                        'If the pocket is auto, but the track length is not auto then make the drivers change....
                        windowset.TrackDimensionChange(dimOverallTrackLength, dimOverallTrackLength.Value, dimOverallTrackLength.AnsweredBy)
                    ElseIf dimPocketLength.Value < 0 AndAlso dimOverallTrackLength.Value < 0 Then
                        'Both auto, so grab the smallest child sub unit
                        Dim subunits As IList(Of AWindow) = Nothing
                        ' With both automatic, the pocket takes the narrowest sub unit width
                        ' of the first window. A width of zero or less is never kept, and if
                        ' no positive width is found the pocket is left as it is.
                        If SharedLibrary.TryGetSubUnits(windowset.Windows(0), WeltaRia.SubUnitTypes.SubUnit, subunits) Then
                            Dim pocketDimension As Single = 0
                            For Each w As WeltaRia.AWindow In subunits
                                If pocketDimension > w.Width OrElse pocketDimension <= 0 Then
                                    pocketDimension = w.Width
                                End If
                            Next
                            If pocketDimension > 0 Then
                                dimPocketLength.Value = pocketDimension
                            End If
                        End If
                    Else
                        ' Example: a width of 72 and a pocket of 14 with 2 pockets give a
                        ' track of 72 + 28 = 100.
                        dimOverallTrackLength.Value = windowset.Width + (dimPocketLength.Value * numberOfPockets)
                    End If
                End If
        End Select
    End Sub

    Public Overridable Sub DimensionChangeLogicGenericMultiPanelDoor(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset, ByVal window As AWindow)
        Dim numPockets As Integer = GetPocketCount(window)
        ' Zero means the Pocket Location question gave no usable answer, so the shared logic
        ' must not run.
        If (numPockets = 0) Then
            'Must define number of pockets, and not apply logic
            Exit Sub
        End If
        DimensionChangeSharedPocketLogic(numPockets, NewDimension, OldDimension, windowset)
    End Sub


    Public Sub FillMultiPanelDoorGeneric(ByVal windowset As AWindowset, ByVal window As AWindow)
        Dim dimPocketLength As WeltaRia.Dimension = windowset.Dimensions("Pocket Length")
        Dim dimOverallTrackLength As WeltaRia.Dimension = windowset.Dimensions("Overall Track Length")
        If Not dimPocketLength Is Nothing AndAlso Not dimOverallTrackLength Is Nothing Then
            'get number of pockets from barn door question.
            Dim numPockets As Integer = GetPocketCount(window)
            If (numPockets = 0) Then
                'Must define number of pockets, and not apply logic
                Exit Sub
            End If
            ' A positive pocket length takes precedence over the track length. When both are
            ' zero or negative, neither is changed.
            If dimPocketLength.Value > 0 Then
                'The Pocket Length is populated and we can work backwards.
                dimOverallTrackLength.Value = windowset.Width + numPockets * dimPocketLength.Value
            Else
                If dimOverallTrackLength.Value > 0 Then
                    'We have an absolute Overall Track Length value and no absolute Pocket Length. 
                    'Working backwards to set the pocket length in the windows will be a greater 
                    'challenge.
                    dimPocketLength.Value = (dimOverallTrackLength.Value - windowset.Width) / numPockets
                End If
            End If
        End If

    End Sub

    Private Function GetPocketCount(ByVal unit As AWindow) As Integer

        'set the default to no pockets, then adjust accordingly based on the number
        'of pockets on the window.
        Dim numberOfPockets As Integer = 0
        Dim qnaPocketLocation As Question = unit.QuestionGroups.FindQuestion("Pocket Location")
        If Not qnaPocketLocation Is Nothing AndAlso Not qnaPocketLocation.CurrentAnswer Is Nothing Then
            ' Only the backend names "Left", "Right" and "Both" count. Any other answer, or no
            ' answer, gives zero.
            Select Case qnaPocketLocation.CurrentAnswerBackendName
                Case "Left", "Right"
                    numberOfPockets = 1
                Case "Both"
                    numberOfPockets = 2
            End Select
        End If
        Return numberOfPockets

    End Function

    Public Sub StandardConfigurationDimensionFiltering(ByVal SourceWindowGroup As AWindowGroup)
        StandardWindowGroupDimensionFiltering(SourceWindowGroup)
        StandardWindowGroupSubUnitDimensionFiltering(SourceWindowGroup)
        ' Group-level filtering runs first. Each windowset is filtered only after all of its
        ' windows have been filtered.
        For Each oWindowset As AWindowset In SourceWindowGroup.WindowSets
            For Each oWindow As AWindow In oWindowset.Windows
                StandardWindowDimensionFiltering(oWindowset, oWindow)
                StandardWindowSubUnitDimensionFiltering(oWindow)
            Next
            StandardWindowsetDimensionFiltering(oWindowset)
            StandardWindowsetSubUnitDimensionFiltering(oWindowset)

        Next
    End Sub

    Private Sub FilterMeasurementTypeQuestionAnswers(ByVal dimensions As DimensionList, ByVal availableMeasurementTypes As Dictionary(Of String, Boolean))
        Dim dimTipToTipMeasurementType As Dimension = dimensions.Item("TipToTip Measurement Type")

        If dimTipToTipMeasurementType Is Nothing Then Exit Sub

        Dim isCurrentAnswerValid As Boolean

        For Each ans As Answer In dimTipToTipMeasurementType.Answers
            isCurrentAnswerValid = False
            ' Blank answers always stay visible. Other answers stay visible only when their
            ' backend name is in the dictionary with the value True.
            If ans.IsBlankAnswer() Then
                isCurrentAnswerValid = True
            Else
                Dim isAnswerValid As Boolean = False
                If availableMeasurementTypes.TryGetValue(ans.BackendName, isAnswerValid) Then
                    isCurrentAnswerValid = isAnswerValid
                End If
            End If
            ans.Visible = isCurrentAnswerValid
        Next
        ' This runs after the visibility changes because the current answer may just have been
        ' hidden.
        SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(dimTipToTipMeasurementType, SharedLibrary.IsNomenclatureBrand(Me))
    End Sub
End Class
