Imports System.Math
Imports WeltaRia
Imports SharedLibrary.MathHelpers

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region " Methods"

#Region " Window Logic "

    'Start CR308 Ellipse (Global Code)


#Region " Ellipse "

    ''' <summary>
    ''' Logic for changing dimension values. The Windowset is essentially an ellipse with the following sides ...
    '''     1) Overall Frame Width (aka Width)
    '''     2) Overall Frame Height (aka short side depending entirely on whether windowset is Above Springline or not)
    '''     3) Overall Frame Radius (aka long side)
    ''' </summary>
    Private Sub DimensionChangeLogicEllipseShared(ByVal newDimension As Dimension, ByVal oldDimension As Dimension, ByVal windowset As AWindowset, ByVal aboveSpringline As Boolean)

        'If (not aboveSpringline), ellipse has os.Height=0 and os.Side=Frame Radius.Point Offset by definition.  Height feels
        ' like it is functioning as its own side, but it's not treated that way.  If (aboveSpringline) the purpose of Height
        ' is to establish os.Side in part by the difference between os.Height and os.Radius.

        'Get Height and Radius.Point Offset from Windowset Dimensions
        Dim radiusPointOffset As Single = 0
        ' Radius Point Offset is read from the last window; with no windows it stays 0.
        If windowset.Windows.Count > 0 Then
            radiusPointOffset = windowset.Windows(windowset.Windows.Count - 1).Dimensions.GetDimensionValue("Frame Radius Point Offset", 0)
        End If
        Dim height As Single
        ' Above springline the Short Side dimension takes the place of the offset. A negative
        ' value of either is treated as 0.
        If aboveSpringline Then
            radiusPointOffset = 0
            height = windowset.Dimensions.GetDimensionValue("Overall Frame Short Side", 0)
            If height < 0 Then height = 0
        Else
            height = 0
            If radiusPointOffset < 0 Then radiusPointOffset = 0
        End If
        ' set ellipcalc radius values to 1/2 width and Height-RPO (short side)
        Dim shortSide As Single = windowset.Height - height - radiusPointOffset
        Dim side As Single = windowset.Width / 2
        ' The values are Single, so the compare uses a tolerance instead of equality.
        Dim isCircle As Boolean = Abs(side - shortSide) < 0.001
        ' Basic means the vertical semi-axis does not exceed half the width, as in 20 against
        ' 24. Because of the tolerance, a circle also counts as basic.
        Dim isBasic As Boolean = (shortSide - side < 0.001)
        'temp variables
        Dim lockDimension As Boolean = False
        Dim lockWidth As Boolean = False
        Dim backendName As String = newDimension.BackendName

        'Logic for handling incorrect radius value reentry
        If backendName <> "Overall Frame Minor Radius" AndAlso newDimension.BackendName.Contains("Minor") Then
            backendName = "Overall Frame Minor Radius"
        ElseIf backendName <> "Overall Frame Height" AndAlso
               (newDimension.BackendName.Contains("Height") OrElse newDimension.BackendName.Contains("Tall")) Then
            backendName = "Overall Frame Height"
        End If
        '--------------------------------------------------------------------------------------
        Select Case backendName
            'Ellipse doesn't allow the sides to be set less than a circle
            '   Determine if passed in radius dimension is trying to be set "less than a circle"
            '   If so, setting lock to true will force the radius value to lock to its current value
            Case "Overall Frame Minor Radius"
                ' The minor radius must stay strictly on its own side of the other semi-axis:
                ' below shortSide in basic orientation, above side otherwise. A value at or
                ' past it is reverted.
                If isBasic Then
                    If newDimension.Value >= shortSide Then lockDimension = True
                Else
                    If newDimension.Value <= side Then lockDimension = True
                End If

            ' The major radius is never accepted from the user. It is only written by the
            ' recalculation below.
            Case "Overall Frame Major Radius"
                'always lock to the degree of square or basic

                lockDimension = True
            Case "Overall Frame Height"
                ' a linked Height dimension requires that it be located above spring line and thus that the ellipse be 
                ' in basic orientation (shortSide = 0 and Radius.Point Offset = 0). 
                ' Oddly, the short side as such cannot be directly changed.
                Dim processed As Boolean = False
                If Not lockDimension Then
                    If height > 0 Then
                        ' Here height holds the Short Side, so the change in Height is applied
                        ' to it as a delta. Example: Short Side 10 with Height going from 40
                        ' to 44 gives 14. Below springline height is 0 and this block is
                        ' skipped.
                        Dim newHeight As Single = height + newDimension.Value - oldDimension.Value
                        Dim newShortSide As Single = windowset.Height - newHeight - radiusPointOffset
                        Dim newIsCircle As Boolean = Abs(side - newShortSide) < 0.001
                        ' The change is accepted only if it leaves both a positive Short Side
                        ' and a positive vertical semi-axis, and does not turn the shape into
                        ' a circle.
                        If newHeight > 0 AndAlso newShortSide > 0 AndAlso Not newIsCircle Then
                            'Lock shortSide and set its value
                            windowset.Dimensions.SetDimensionValue("Overall Frame Short Side", newHeight, AnsweredBy.System)
                            height = newHeight
                            shortSide = newShortSide
                            'Calculate and set new radius values
                            isCircle = newIsCircle
                            processed = True
                        End If
                    End If
                End If
                'Shortside=0 and height = shortside
                If Not processed Then
                    ' Height changes not accepted above are reverted when they do not exceed
                    ' the Short Side. Below springline that means only values of 0 or less.
                    If newDimension.Value <= height Then lockDimension = True
                End If
                ' A Height change that is neither accepted above nor reverted recalculates the
                ' radii without using the current minor radius.
                If Not (processed Or lockDimension) Then lockWidth = True 'CR648 along with real logic in ValidateWidth
            Case "Overall Frame Width"
                lockWidth = True 'CR648 was previously lockDimension
            ' Short Side is checked only above springline; below it the change falls through
            ' to the recalculation. It must stay below the total Height, and it cannot be
            ' changed while the current Short Side is 0.
            Case "Overall Frame Short Side"
                If aboveSpringline Then
                    If newDimension.Value >= windowset.Height Then
                        lockDimension = True
                    ElseIf height <= 0 Then
                        lockDimension = True
                    Else
                        lockWidth = True
                    End If
                End If
        End Select
        'Special cases
        If isCircle Then lockDimension = True

        ' A reverted value leaves both radii untouched.
        If lockDimension Then
            'Reset to last value
            newDimension.SetValueAndAnsweredBy(oldDimension.Value, AnsweredBy.System)
        Else
            ' Recalculation needs both semi-axes positive, and above springline also a
            ' positive Short Side.
            If side > 0 AndAlso shortSide > 0 Then
                If height > 0 OrElse Not aboveSpringline Then
                    Dim newWidth As Single = 0
                    ' With lockWidth the calculator gets 0 instead of the current minor
                    ' radius. Its X and Y radii then overwrite Minor and Major.
                    If Not lockWidth Then newWidth = windowset.Dimensions.GetDimensionValue("Overall Frame Minor Radius", 0) 'CR648
                    'Calculate new radii values (basic or trued up square)
                    Dim ellipcalc As New EllipseCalculator(side, shortSide, CDbl(newWidth), True)
                    windowset.Dimensions.SetDimensionValue("Overall Frame Minor Radius", CSng(ellipcalc.XAxisRadius), AnsweredBy.System)
                    windowset.Dimensions.SetDimensionValue("Overall Frame Major Radius", CSng(ellipcalc.YAxisRadius), AnsweredBy.System)
                End If
            End If
        End If

    End Sub

#End Region

#Region " Eyebrow"
    ''' <summary>
    ''' Eyebrow resting on the springline: Short Side is forced to 0, Height must stay below
    ''' half the Width, and Radius must exceed half the Width. A change that breaks either rule
    ''' is reverted.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicEyebrow(ByVal NewDimension As Dimension,
                                                       ByVal OldDimension As Dimension,
                                                       ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Eyebrow]>")
        Dim wsRadiusDimension As Dimension

        ' Locking happens only when the windowset has a Width dimension. Radius is locked in
        ' both branches; growable windowsets also lock Height.
        If (Not windowset.Dimensions("Overall Frame Width") Is Nothing) Then
            'If windowset is One Direction we do not allow the user the ability to link the dimensions
            If (windowset.GrowSize) Then
                Dim SinglePanner As Boolean = False
                'If there are 1 windows and a call width is present on 
                'that window we consider it a panner
                If (windowset.Windows.Count = 1) Then
                    'Is Call Width populated and greater than 0
                    If Not windowset.Windows(0).Dimensions("Call Width") Is Nothing Then
                        If windowset.Windows(0).Dimensions("Call Width").Value > 0 Then
                            SinglePanner = True
                        End If
                    End If
                End If

                'Disallow the user ability to link the radius dimension.
                'If a panner all dimensions should be moveably and not linked.
                windowset.Dimensions("Overall Frame Radius").Locked = True

                'If windowset is Panner and Looks Like a Eyebrow or Not ...
                ' override the frame height
                windowset.Dimensions("Overall Frame Height").Locked = True

            Else 'One or Two Direction
                'Disallow the user ability to link the radius dimension.
                'Unlike penners, fixed windowsets can still link all dimensions except the radius
                windowset.Dimensions("Overall Frame Radius").Locked = True
            End If

        End If

        'Make sure short side is set to 0
        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            ' Done before the calculations below, so they all run with Short Side at 0.
            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(0, AnsweredBy.System)
        End If

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                ' Example: Width 60 with Height 20 keeps Height and recalculates Radius,
                ' because 30 > 20. With Height 35, Height is recalculated from Radius instead.
                ' When Height is 0, only a Radius above half the Width drives a new Height.
                If windowset.Dimensions("Overall Frame Height").Value > 0 Then
                    If windowset.Dimensions("Overall Frame Width").Value / 2 > windowset.Dimensions("Overall Frame Height").Value Then
                        windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(CalcRadius(windowset), AnsweredBy.System)
                    Else
                        windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(CalcHeight(windowset), AnsweredBy.System)
                    End If
                ElseIf windowset.Dimensions("Overall Frame Radius").Value > 0 Then
                    If windowset.Dimensions("Overall Frame Radius").Value > windowset.Width / 2 Then
                        windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(CalcHeight(windowset), AnsweredBy.System)
                    End If
                End If
            Case "Overall Frame Height"
                If windowset.Dimensions("Overall Frame Width").Value > 0 Then
                    ' Example: with Width 60, a Height of 30 or more is reverted. With Width 0
                    ' nothing happens.
                    If windowset.Dimensions("Overall Frame Height").Value < windowset.Dimensions("Overall Frame Width").Value / 2 Then
                        windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(CalcRadius(windowset), AnsweredBy.System)
                    Else
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                    End If
                End If
            Case "Overall Frame Radius"
                ' A Radius no larger than half the Width is reverted.
                If windowset.Dimensions("Overall Frame Radius").Value > windowset.Dimensions("Overall Frame Width").Value / 2 Then
                    windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(CalcHeight(windowset), AnsweredBy.System)
                Else
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                End If
        End Select

        ' Windows take the windowset height on every change, including reverted ones and a
        ' height of 0.
        For Each window As AWindow In windowset.Windows
            window.Height = windowset.Height
        Next

        'make sure the radius isn't NaN and it's not a window.
        wsRadiusDimension = windowset.Dimensions("Overall Frame Radius")
        ' A NaN radius is stored as -1 and marked Unknown.
        If (Not wsRadiusDimension Is Nothing) AndAlso Single.IsNaN(wsRadiusDimension.Value) Then
            wsRadiusDimension.SetValueAndAnsweredBy(-1, AnsweredBy.Unknown)
        End If

    End Sub

#End Region

#Region " Eyebrow Above Springline"
    ''' <summary>
    ''' Eyebrow raised on a short side: Height = Short Side + arc rise, where the rise comes
    ''' from Radius and Width. Later steps in each case read values that earlier steps wrote, so
    ''' the order of the steps matters.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicEyebrowAboveSpringline(ByVal NewDimension As Dimension,
                                     ByVal OldDimension As Dimension,
                            ByVal windowset As Windowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[EyebrowAboveSpringline]>")

        'Logic Math Variables
        Dim newShortSide As Single
        Dim newRadiusValue As Single
        Dim heightValue As Single

        'Logic Dimensions
        Dim Width As WeltaRia.Dimension = windowset.Dimensions("Overall Frame Width")
        Dim Height As WeltaRia.Dimension = windowset.Dimensions("Overall Frame Height")
        Dim Radius As WeltaRia.Dimension = windowset.Dimensions("Overall Frame Radius")
        Dim ShortSide As WeltaRia.Dimension = windowset.Dimensions("Overall Frame Short Side")

        'Eyebrows don't support locking.
        If Not Radius Is Nothing Then Radius.Locked = True

        ' For a single window with a Call Width dimension, a Width change first takes the
        ' radius from GetRadiusfromWidth, and the Width case below uses it. A result of 0 or
        ' less leaves Radius alone.
        If windowset.Windows.Count = 1 AndAlso NewDimension.BackendName = "Overall Frame Width" Then
            If Not windowset.Windows(0).Dimensions("Call Width") Is Nothing Then
                newRadiusValue = GetRadiusfromWidth(windowset, "Half")

                If newRadiusValue > 0 Then
                    Radius.SetValueAndAnsweredBy(newRadiusValue, AnsweredBy.System)
                End If
            End If
        End If


        Select Case NewDimension.BackendName
            'Case Overall Frame Width
            ' Note: Be very careful switching the order of the case statements, it could change how 
            ' the  Ellipse math is performed. 
            Case "Overall Frame Width"
                'All we need to keep track of is is there a single call width now.
                ValidateRadius(NewDimension, windowset)
                ' Rise of a circular arc of radius R over the chord W: R - sqrt(R² - (W/2)²).
                ' Example: R 50 and W 60 give 50 - 40 = 10. When R is below W/2 the value
                ' under the root is negative, the result is NaN, and the fallback below
                ' applies.
                newShortSide = Radius.Value - Sqrt((Radius.Value ^ 2) - ((Width.Value / 2) ^ 2))
                If Single.IsNaN(newShortSide) Then
                    ' default to width measured from spring line
                    ' if there is no radius value because it is not a short width 
                    ' that calls for a height rule
                    newRadiusValue = CalcRadius(windowset)
                    ' The fallback radius is written only when it is finite.
                    If Not Single.IsInfinity(newRadiusValue) AndAlso Not Single.IsNaN(newRadiusValue) Then
                        Radius.SetValueAndAnsweredBy(newRadiusValue, AnsweredBy.System)
                        newShortSide = newRadiusValue - Sqrt((newRadiusValue ^ 2) - ((Width.Value / 2) ^ 2))
                    End If
                End If

                ' Height is the total height, so Short Side = Height - rise (Height 25 and
                ' rise 10 give 15). When Height does not exceed the rise, a positive Short
                ' Side is kept and Height is rebuilt from it. When neither holds, nothing
                ' changes.
                If Height.Value > newShortSide AndAlso Height.Value > 0 Then
                    'Updating Short Side Automatically
                    ShortSide.SetValueAndAnsweredBy(CSng(Height.Value - newShortSide), AnsweredBy.System)
                ElseIf ShortSide.Value > 0 Then
                    'Updating Height Automatically
                    Height.SetValueAndAnsweredBy(CSng(ShortSide.Value + newShortSide), AnsweredBy.System)
                End If


                'Case Overall Frame Height
            Case "Overall Frame Height"
                ' Short Side is written before the check below reads it, so the branch taken
                ' depends on the new value.
                If Width.Value > 0 AndAlso Radius.Value > 0 Then
                    ShortSide.SetValueAndAnsweredBy(CalcSide(windowset), AnsweredBy.System)
                End If

                If Width.Value > 0 Then
                    If ShortSide.Value > 0 Then
                        Radius.SetValueAndAnsweredBy(CalcRadius(windowset), AnsweredBy.System)
                    ElseIf Radius.Value > (Width.Value / 2) Then
                        ShortSide.SetValueAndAnsweredBy(CalcSide(windowset), AnsweredBy.System)
                    End If
                End If
                'Case Overall Frame Short Side
            Case "Overall Frame Short Side"

                If Width.Value > 0 Then
                    ' newShortSide here is the arc rise, Height - Short Side. A new radius is
                    ' derived only when the rise is positive, below half the Width, and no
                    ' call width sets the radius. Otherwise a Radius above half the Width
                    ' rebuilds Height, and anything else is reverted.
                    newShortSide = Height.Value - ShortSide.Value
                    'CR222: If under both width/2 and height, then there is a new radius!
                    If newShortSide < (Width.Value / 2) And newShortSide > 0 AndAlso Not CallWidthSetsRadius(windowset) Then
                        Radius.SetValueAndAnsweredBy(CalcRadius(windowset), AnsweredBy.System)
                    ElseIf Radius.Value > (Width.Value / 2) Then
                        Height.SetValueAndAnsweredBy(CalcHeight(windowset), AnsweredBy.System)
                    Else
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                    End If
                End If
                'Case Overall Frame Radius
            Case "Overall Frame Radius"
                ' Radius must exceed half the Width unless a call width sets it.
                If (Width.Value / 2) >= Radius.Value And Not CallWidthSetsRadius(windowset) Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                Else
                    ValidateRadius(NewDimension, windowset)
                    If Width.Value > 0 Then
                        newShortSide = Radius.Value - Sqrt((Radius.Value ^ 2) - ((Width.Value / 2) ^ 2))
                        ' When a call height sets the Short Side, Short Side is kept and
                        ' Height is rebuilt from it instead, if Short Side is positive.
                        If Height.Value > newShortSide AndAlso Not CallHeightSetsShortSide(windowset) Then
                            'Updating Short Side Automatically
                            ShortSide.SetValueAndAnsweredBy(CSng(Height.Value - newShortSide), AnsweredBy.System)
                        ElseIf ShortSide.Value > 0 Then
                            'Updating Height Automatically
                            Height.SetValueAndAnsweredBy(CSng(ShortSide.Value + newShortSide), AnsweredBy.System)
                        End If
                    End If
                End If
        End Select

        'Sets the height of the windows to the windowset height
        If windowset.Height > 0 Then
            ' Windows follow only a positive windowset height.
            For Each window As AWindow In windowset.Windows
                window.Height = windowset.Height
            Next
        End If

        ' Final guard after all updates: Height must exceed Short Side, and Short Side must
        ' stay below Height, or the changed value is reverted.
        Select Case NewDimension.BackendName
            Case "Overall Frame Height"
                If Height.Value <= windowset.Dimensions.GetDimensionValue("Overall Frame Short Side") Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                End If
            Case "Overall Frame Short Side"
                heightValue = windowset.Dimensions.GetDimensionValue("Overall Frame Height")

                ' A negative Height turns off the Short Side guard.
                If heightValue >= 0 AndAlso ShortSide.Value >= heightValue Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                End If
        End Select

        ' With custom mulling, the parent group must recalculate the frame start Y values,
        ' because Height may have changed.
        If windowset.CustomMulling AndAlso Not IsNothing(windowset.ParentWindowGroup) Then
            'We need to reset the Frame Start/End Y values to the new Height because of rule change DE152
            windowset.ParentWindowGroup.ForceCalculateStartYs = True
        End If
    End Sub

#End Region

    'End CR308 Ellipse (Global Code)


#Region " FullOval"
    Public Overridable Sub DimensionChangeLogicFullOval(ByVal NewDimension As Dimension,
                                       ByVal OldDimension As Dimension,
                              ByVal windowset As AWindowset)

        'CR170
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[FullOval]>")
        ' Only windowsets that do not grow push a positive new Height to each window's Frame
        ' Height. Other changes are left alone here.
        If Not windowset.GrowSize Then
            If NewDimension.BackendName = "Overall Frame Height" AndAlso NewDimension.Value > 0 Then
                'when you change Height of the windowset, set the height of the windows to this height
                For Each window As AWindow In windowset.WindowsGrid.Windows
                    window.Dimensions("Frame Height").SetValueAndAnsweredBy(NewDimension.Value, AnsweredBy.System)
                Next
            End If
        End If
    End Sub
#End Region
#Region " Gothic Eyebrow"
    Public Overridable Sub DimensionChangeLogicGothicEyebrow(ByVal NewDimension As Dimension,
                               ByVal OldDimension As Dimension,
                      ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[GothicEyebrow]>")

        ' Both branches make the same call, so every dimension change is validated through
        ' ValidateRadiusGothicEyebrow.
        Select Case NewDimension.BackendName
            Case "Overall Frame Width", "Frame Height"
                ValidateRadiusGothicEyebrow(NewDimension, windowset)
            Case Else
                ValidateRadiusGothicEyebrow(NewDimension, windowset)
        End Select

    End Sub
#End Region

#Region " Gothic Eyebrow Above Springline"
    Public Overridable Sub DimensionChangeLogicGothicEyebrowAboveSpringline(ByVal dimension As Dimension, ByVal tempdimension As Dimension,
                      ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[GothicEyebrowAboveSpringline]>")

        Dim newShortside As Single
        Dim accumulateWidth As Single
        Dim sizes As Single
        Dim mull As Mull
        Dim window As AWindow
        'Calculate the proper width when the dimension changed is the width
        'Logic is based on highlight radius
        Select Case dimension.BackendName
            Case "Overall Frame Width"
                ' Runs only with positive Height and Short Side. A rise above Height sets
                ' Height to rise + Short Side; otherwise Short Side takes up the difference.
                If windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                    ' newShortside is the rise of the pointed arch above the springline,
                    ' sqrt(R² - (R - W/2)²), not the Short Side dimension. Example: R 40 and W
                    ' 60 give sqrt(1600 - 100) ≈ 38.73. The value under the root is negative,
                    ' and the result NaN, when R is below W/4.
                    newShortside = Math.Sqrt(Math.Pow(windowset.Dimensions("Overall Frame Radius").Value, 2) - Math.Pow(windowset.Dimensions("Overall Frame Radius").Value - windowset.Dimensions("Overall Frame Width").Value / 2, 2))
                    If newShortside > windowset.Dimensions("Overall Frame Height").Value Then
                        windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(newShortside + windowset.Dimensions("Overall Frame Short Side").Value, AnsweredBy.System)
                    Else
                        windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - newShortside, AnsweredBy.System)
                    End If
                End If
                ' The name test always holds in this case. The mull step runs only when the
                ' new and old dimensions are different objects.
                If InStr(dimension.BackendName, "Width") > 0 And dimension IsNot tempdimension Then
                    For Each mull In windowset.mulls
                        accumulateWidth = accumulateWidth + mull.Width
                    Next
                    'Offset all mulls and windows by the accumulated mull size
                    sizes = (dimension.Value - accumulateWidth) / windowset.NumberWide
                    For Each window In windowset.WindowsGrid.Windows
                        window.Dimensions("Frame Width").SetValueAndAnsweredBy(sizes, AnsweredBy.System)
                    Next
                End If
                ' when height is changed
            Case "Overall Frame Height"
                ' The new Height must exceed the arch rise, or it is reverted.
                If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                    newShortside = Math.Sqrt(Math.Pow(windowset.Dimensions("Overall Frame Radius").Value, 2) - Math.Pow(windowset.Dimensions("Overall Frame Radius").Value - windowset.Dimensions("Overall Frame Width").Value / 2, 2))
                    If windowset.Dimensions("Overall Frame Height").Value > newShortside Then
                        windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - newShortside, AnsweredBy.System)
                    Else
                        dimension.SetValueAndAnsweredBy(tempdimension.Value, AnsweredBy.System)
                    End If
                End If
            Case "Overall Frame Short Side"
                If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
                    ' Short Side must stay below Height, and the rise it leaves must exceed
                    ' half the Width, matching the rule that the radius must exceed half the
                    ' Width.
                    If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                        dimension.SetValueAndAnsweredBy(tempdimension.Value, AnsweredBy.System)
                    ElseIf windowset.Dimensions("Overall Frame Width").Value / 2 < windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value Then
                        Dim radius As Single
                        Dim Height1 As Single
                        Dim Width1 As Single
                        Dim shortSide As Single
                        Height1 = windowset.Dimensions("Overall Frame Height").Value
                        Width1 = windowset.Dimensions("Overall Frame Width").Value
                        shortSide = dimension.Value
                        ' Radius of each arc of the pointed arch, from span W and rise h =
                        ' Height - Short Side: R = W/4 + h²/W. This reverses the rise formula
                        ' used in the other cases. Example: W 60, Height 50 and Short Side 10
                        ' give h 40 and R = 15 + 1600/60 ≈ 41.67.
                        radius = (Width1 / 4 + ((Height1 - shortSide) ^ 2) / Width1)
                        windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(radius, AnsweredBy.System)
                    Else
                        dimension.SetValueAndAnsweredBy(tempdimension.Value, AnsweredBy.System)
                    End If
                End If
            Case "Overall Frame Radius"
                If windowset.Dimensions("Overall Frame Width").Value > 0 Then
                    ' A radius of half the Width or less is reverted.
                    If dimension.Value * 2 > windowset.Dimensions("Overall Frame Width").Value Then
                        newShortside = Math.Sqrt(Math.Pow(windowset.Dimensions("Overall Frame Radius").Value, 2) - Math.Pow(windowset.Dimensions("Overall Frame Radius").Value - windowset.Dimensions("Overall Frame Width").Value / 2, 2))
                        If newShortside < windowset.Dimensions("Overall Frame Height").Value Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - newShortside, AnsweredBy.System)
                        Else
                            windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value + newShortside, AnsweredBy.System)
                        End If
                    Else
                        dimension.SetValueAndAnsweredBy(tempdimension.Value, AnsweredBy.System)
                    End If
                End If
        End Select

        ' Final guard, run only when both dimensions exist: Height must exceed Short Side.
        If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
            If dimension.BackendName = "Overall Frame Height" AndAlso windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                dimension.SetValueAndAnsweredBy(tempdimension.Value, AnsweredBy.System)
            End If
            If dimension.BackendName = "Overall Frame Short Side" AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                dimension.SetValueAndAnsweredBy(tempdimension.Value, AnsweredBy.System)
            End If
        End If
        If windowset.CustomMulling AndAlso Not IsNothing(windowset.ParentWindowGroup) Then
            'We need to reset the Frame Start/End Y values to the new Height because of rule change DE152
            windowset.ParentWindowGroup.ForceCalculateStartYs = True
        End If
    End Sub
#End Region
#Region " HalfRoundAboveSpringline"
    ''' <summary>
    ''' Half round on a short side: the arc rise is half the Width, so Height = Short Side +
    ''' Width/2. Short Side is always locked against linking.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicHalfRoundAboveSpringline(ByVal NewDimension As Dimension,
                               ByVal OldDimension As Dimension,
                      ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[HalfRoundAboveSpringline]>")

        'Logic Dimensions
        If Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
            windowset.Dimensions("Overall Frame Short Side").Locked = True
        End If
        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                ' default display for width is width at springline
                If windowset.Dimensions("Overall Frame Height").Value > 0 Then
                    ' Example: Width 48 with Height 30 gives Short Side 6. A Height of 24 or
                    ' less is instead reset to Short Side + 24.
                    If (windowset.Dimensions("Overall Frame Width").Value / 2) < windowset.Dimensions("Overall Frame Height").Value Then
                        windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value -
                                                              windowset.Dimensions("Overall Frame Width").Value / 2, AnsweredBy.System)

                    Else
                        windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value +
                   windowset.Dimensions("Overall Frame Width").Value / 2, AnsweredBy.System)
                    End If
                End If
            Case "Overall Frame Height"
                ' Height must exceed half the Width, or it is reverted.
                If (windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Width").Value / 2) Then
                    'constarnio higher then frame width / 2  shorside = height - width / 2 -2 * radius point offset
                    ' Handles CR621: Short Side < Height / 2
                    If windowset.Windows(0).WindowType = WindowTypes.TriangleHalfCircle Then
                        windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value -
                                                                                 (windowset.Dimensions("Overall Frame Width").Value -
                                                                                  windowset.mulls(0).Width - 2 * windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value) / 2, AnsweredBy.System)

                    Else
                        windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value -
                                       windowset.Dimensions("Overall Frame Width").Value / 2, AnsweredBy.System)
                    End If

                Else
                    windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
                End If
                'Once dimensions are refreshed, validation logic will 
                'fall back to Case "Overall Frame Short Side" to set the height value
            Case "Overall Frame Short Side"
                If (windowset.Dimensions("Overall Frame Width").Value > 0) Then
                    'this is a display only dimension and it is derived from
                    'height and radius point offset
                    If windowset.Windows(0).WindowType = WindowTypes.TriangleHalfCircle Then
                        windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value +
                                                                             (windowset.Dimensions("Overall Frame Width").Value - windowset.mulls(0).Width - 2 * windowset.Windows(0).Dimensions("Frame Radius Point Offset").Value) / 2, AnsweredBy.System)
                    Else
                        windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value +
                                                                           windowset.Dimensions("Overall Frame Width").Value / 2, AnsweredBy.System)
                    End If

                    ' In this method, window heights are updated only on Short Side changes.
                    For Each window As AWindow In windowset.Windows
                        window.Height = windowset.Height
                    Next
                End If
        End Select
        If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
            If NewDimension.BackendName = "Overall Frame Height" AndAlso windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
            End If
            If NewDimension.BackendName = "Overall Frame Short Side" AndAlso windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.System)
            End If
        End If
        If windowset.CustomMulling AndAlso Not IsNothing(windowset.ParentWindowGroup) Then
            'We need to reset the Frame Start/End Y values to the new Height because of rule change DE152
            windowset.ParentWindowGroup.ForceCalculateStartYs = True
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
