' Adjusts the glass offset parameters of one unit in a multi-wide window drawing, and fills a
' drawing's parameter list with frame dimensions chosen by its parametric shape. The adjustment
' splits the overall glass width into equal per-unit shares. It uses CurrentUnitProcessing and
' UnitWide, which must already be set on DrawingInfo, to decide whether the unit is the first, a
' middle or the last one. It then rewrites the "Glass Left Side Offset" and "Glass Right Side
' Offset" parameters in place, using a glass and width sample from GetGlassExample. That sample
' hook is empty here, so the adjustment only acts when a derived class supplies positive sample
' values.
Imports System.Math
Imports WeltaRia.PK1.PartFactory
Imports WeltaRia.PK3.FrameFactory
Imports WeltaRia.PK3
Imports ZALDETIA.Parametrics
Imports PK20_DrawingLogic
Imports ZALDETIA.Modelspace
Partial Public Class NonCS_DrawingLogic
    Inherits WeltaRia.VSAPKLibrary
    ''' <summary>
    ''' Changes DrawingInfo in place. CurrentUnitProcessing is treated as 1-based, because unit 1
    ''' gets a zero left share in the ratio math below. UnitWide is the number of units side by
    ''' side.
    ''' </summary>
    Public Overridable Function GetMultiwideHackProportionAdjustment(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation) As Boolean


        If Not IsNothing(window) Then

            ' The total glass width across all units, which the ratios below split into equal
            ' shares of OverallGlassWidth / UnitWide.
            Dim OverallGlassWidth As Single = GetMultiwideOverallGlassWidth(window, DrawingInfo)


            'go get the glass example size for this dealer
            'this call has alot of assumptions.  One being that the first lite has at least some lite and this is all that 
            'is computed on.  If one lite is so large that it would return 2 sample sheets in the custom procedure 
            'then this call will return a bad size.
            Dim GlassExample, WidthExample As Single
            ' Both outputs start at 0. If the override leaves either one non-positive, the whole
            ' adjustment below is skipped.
            GetGlassExample(window, DrawingInfo, DrawingInfo.CurrentUnitProcessing, GlassExample, WidthExample)


            If GlassExample > 0 And WidthExample > 0 Then
                'we have a glass example and a width example.   lets adjust

                Dim HackGlassOffsetLeft As ParametricParameter = Nothing
                Dim HackGlassOffsetRight As ParametricParameter = Nothing
                Dim UnitGlassOffsetLeft As ParametricParameter = Nothing
                Dim UnitGlassOffsetRight As ParametricParameter = Nothing

                'find glass offsets for the complete window unit
                For Each d_parameter As ParametricParameter In (DrawingInfo.Parameters)
                    Select Case d_parameter.Name
                        Case "Glass Left Side Offset"
                            HackGlassOffsetLeft = d_parameter
                        Case "Glass Right Side Offset"
                            HackGlassOffsetRight = d_parameter
                    End Select
                Next

                ' The glass width to the left of the current unit, assuming equal shares. For
                ' example, overall 90, UnitWide 3 and unit 2 give 90*1/3 = 30; unit 1 gives 0.
                ' VB's / keeps the fraction.
                Dim CurrentXRatio As Single = OverallGlassWidth * ((DrawingInfo.CurrentUnitProcessing - 1) / DrawingInfo.UnitWide)
                ' The glass width to the right of the current unit. With overall 90 and UnitWide
                ' 3, unit 2 gives 30, and unit 3 (the last) gives 0.
                Dim LastXRatio As Single = OverallGlassWidth * ((DrawingInfo.UnitWide - DrawingInfo.CurrentUnitProcessing) / DrawingInfo.UnitWide)
                ' Both positive means a middle unit, which needs UnitWide >= 3. Only the left
                ' share positive means the last unit. Only the right share positive means the
                ' first unit. Neither (a single unit) changes nothing.
                If CurrentXRatio > 0 And LastXRatio > 0 Then
                    'a middle hack thing... we're in the middle of at least 3 units.
                    If Not IsNothing(DrawingInfo.UnitParameters) AndAlso DrawingInfo.UnitParameters.Count >= DrawingInfo.CurrentUnitProcessing - 1 Then
                        'because we need to read some of the divider line parameters get a direct hack onto the divider line parameter list
                        Dim unit_dividers As ParametricParameterList = DrawingInfo.UnitParameters.Item(DrawingInfo.CurrentUnitProcessing - 1)
                        ' Reads the per-unit list at index CurrentUnitProcessing - 1. Its right
                        ' offset is the reference that the whole-window left offset is measured
                        ' against.
                        For Each d_parameter As ParametricParameter In (unit_dividers)
                            Select Case d_parameter.Name
                                Case "Glass Left Side Offset"
                                    UnitGlassOffsetLeft = d_parameter
                                Case "Glass Right Side Offset"
                                    UnitGlassOffsetRight = d_parameter
                            End Select
                        Next

                        ' The current unit's right-hand share of the sample width rather than of
                        ' the real glass width. For example, WidthExample 90, UnitWide 3 and unit
                        ' 2 give 30.
                        Dim ex_LastXRatio As Single = WidthExample * ((DrawingInfo.UnitWide - DrawingInfo.CurrentUnitProcessing) / DrawingInfo.UnitWide)
                        Dim Change As Single
                        If Not IsNothing(HackGlassOffsetLeft) AndAlso Not IsNothing(UnitGlassOffsetRight) Then
                            ' The unit's right offset minus the glass width up to the end of this
                            ' unit gives a local position. Change is how far the left offset sits
                            ' past that position. For example, HackLeft 5, UnitRight 62 and 90*2/3
                            ' = 60 give Change = 5 - 2 = 3, so the left offset becomes 8.
                            Change = HackGlassOffsetLeft.FloatValue - (UnitGlassOffsetRight.FloatValue - CSng(OverallGlassWidth * (DrawingInfo.CurrentUnitProcessing / DrawingInfo.UnitWide)))

                            HackGlassOffsetLeft.FloatValue += Change


                            If Not IsNothing(HackGlassOffsetRight) Then
                                ' The right offset takes whatever remains of the right-hand sample
                                ' share after the left offset and the sample glass. Continuing the
                                ' example, 30 - (8 + 20) = 2.
                                HackGlassOffsetRight.FloatValue = ex_LastXRatio - (HackGlassOffsetLeft.FloatValue + GlassExample)
                            End If
                        End If
                    End If
                ElseIf CurrentXRatio > 0 Then
                    'an end

                    If Not IsNothing(DrawingInfo.UnitParameters) AndAlso DrawingInfo.UnitParameters.Count >= DrawingInfo.CurrentUnitProcessing - 1 Then
                        ' The last unit reads the same per-unit list as the middle case, to get
                        ' the unit's right offset as its reference.
                        Dim unit_dividers As ParametricParameterList = DrawingInfo.UnitParameters.Item(DrawingInfo.CurrentUnitProcessing - 1)
                        For Each d_parameter As ParametricParameter In (unit_dividers)
                            Select Case d_parameter.Name
                                Case "Glass Left Side Offset"
                                    UnitGlassOffsetLeft = d_parameter
                                Case "Glass Right Side Offset"
                                    UnitGlassOffsetRight = d_parameter
                            End Select
                        Next

                        Dim Change As Single
                        If Not IsNothing(UnitGlassOffsetRight) AndAlso Not IsNothing(HackGlassOffsetLeft) Then
                            Change = OverallGlassWidth - CSng(OverallGlassWidth * ((DrawingInfo.UnitWide - 2) / DrawingInfo.UnitWide))
                            ' Same shift as the middle case, but the reference point is the glass
                            ' width covering UnitWide - 2 units. For example, overall 90, UnitWide
                            ' 3, HackLeft 5 and UnitRight 32 give 5 - (32 - 30) = 3, so the left
                            ' offset becomes 8.
                            Change = HackGlassOffsetLeft.FloatValue - (UnitGlassOffsetRight.FloatValue - CSng(OverallGlassWidth * ((DrawingInfo.UnitWide - 2) / DrawingInfo.UnitWide)))

                            HackGlassOffsetLeft.FloatValue += Change
                        End If

                    End If
                ElseIf LastXRatio > 0 Then

                    ' For the first unit, this is the sample width taken by all the other units.
                    ' For example, WidthExample 90 and UnitWide 3 give 60, which leaves 30 for
                    ' this unit.
                    Dim ex_LastXRatio As Single = WidthExample * ((DrawingInfo.UnitWide - 1) / DrawingInfo.UnitWide)

                    If Not IsNothing(HackGlassOffsetLeft) AndAlso Not IsNothing(HackGlassOffsetRight) Then
                        ' The first unit's sample share minus the left offset and the sample
                        ' glass. For example, 90 - 60 - (4 + 20) = 6. The per-unit list is not
                        ' consulted in this branch.
                        Dim change As Single = WidthExample - ex_LastXRatio - (HackGlassOffsetLeft.FloatValue + GlassExample)
                        HackGlassOffsetRight.Value = change
                    End If

                End If
            End If


        End If

    End Function
    ''' <summary>
    ''' Its body is empty, so both ByRef outputs keep whatever the caller passed in.
    ''' GetMultiwideHackProportionAdjustment passes zeros, so a derived class must override this for
    ''' any adjustment to happen.
    ''' </summary>
    Public Overridable Sub GetGlassExample(ByVal window As AWindow, ByVal DrawingInfo As DrawingInformation, ByVal CurrentUnit As Integer, ByRef GlassExample As Single, ByRef WidthExample As Single)
        'for dealers that have custom new lite assignment code.  The code does some internal dealer logic to figure out how
        'to subdivide glass.  The drawing logic has to make some assumptuons in order to adjust the glass len offsets
        'proportionally.  It assumes that the largest example (either by lite area or by width of a panned lite, but mostly
        'areas ) returned from the custom call to find glass example unit size.  This call is available so the dealer can specify
        'how the largest lite size is determined.  
    End Sub
    ''' <summary>
    ''' Always adds StartX, StartY, Frame Width and Frame Height. It then adds extra frame
    ''' dimensions chosen by ParametricName and sometimes narrowed by Shape, copying each value from
    ''' window.Dimensions under the same name unless noted below.
    ''' </summary>
    Public Overridable Sub GetGenericDimensionalParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        DrawingInfo.Parameters.Add("StartX", window.StartX)
        DrawingInfo.Parameters.Add("StartY", window.StartY)
        DrawingInfo.Parameters.Add("Frame Width", window.Dimensions.GetDimensionValue("Frame Width"))
        DrawingInfo.Parameters.Add("Frame Height", window.Dimensions.GetDimensionValue("Frame Height"))

        ' Facing is added only for Left or Right. Any other facing leaves no Facing parameter at
        ' all.
        If (window.Facing = FacingTypes.Left) Then
            DrawingInfo.Parameters.Add("Facing", "Left")
        ElseIf (window.Facing = FacingTypes.Right) Then
            DrawingInfo.Parameters.Add("Facing", "Right")
        End If

        ' Any ParametricName not listed here, or a listed name whose Shape matches no inner case,
        ' gets only the generic parameters above.
        Select Case DrawingInfo.ParametricName
            Case "RightTriangle", "IsoscelesTriangle"
                Select Case DrawingInfo.Shape

                    Case WindowTypes.BottomLeftTriangle, WindowTypes.BottomRightTriangle, WindowTypes.TopLeftTriangle, WindowTypes.IsoscelesTriangle
                        DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))

                    Case WindowTypes.TrapezoidTriangle
                        DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))
                        DrawingInfo.Parameters.Add("Frame Left Head Length", window.Dimensions.GetDimensionValue("Frame Left Head Length"))
                        DrawingInfo.Parameters.Add("Frame Right Head Length", window.Dimensions.GetDimensionValue("Frame Right Head Length"))
                End Select


            Case "TruncatedHip"
                DrawingInfo.Parameters.Add("Frame Head Length", window.Dimensions.GetDimensionValue("Frame Head Length"))
            Case "ClipCorner", "DoubleClipCorner"

                Select Case DrawingInfo.Shape
                    Case WindowTypes.BlindSpanClippedBottomRectangle
                        ' This shape gets a fixed short side of 0 instead of a value read from the
                        ' window's dimensions.
                        DrawingInfo.Parameters.Add("Frame Short Side", 0.0F)
                    Case Else
                        DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))
                End Select
                DrawingInfo.Parameters.Add("Frame Head Length", window.Dimensions.GetDimensionValue("Frame Head Length"))
            Case "Parallelogram", "PitchedParallelogram"
                DrawingInfo.Parameters.Add("Frame Pitch Offset", window.Dimensions.GetDimensionValue("Frame Pitch Offset"))
            Case "HalfRound"
                Select Case DrawingInfo.Shape
                    Case WindowTypes.Ellipticalarch
                        DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))

                End Select

            Case "QuarterCircle"
                DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))
                DrawingInfo.Parameters.Add("Frame Radius", window.Dimensions.GetDimensionValue("Frame Radius"))
                ' The stored name drops the "Frame" prefix that the source dimension has.
                DrawingInfo.Parameters.Add("Radius Point Offset", window.Dimensions.GetDimensionValue("Frame Radius Point Offset"))
            Case "Eyebrow", "DoubleHungEyebrow", "EyebrowFrench"

                DrawingInfo.Parameters.Add("Frame Radius", window.Dimensions.GetDimensionValue("Frame Radius"))
                Select Case DrawingInfo.Shape
                    Case WindowTypes.TopRightGree
                        DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))
                End Select

                ' Only the French variant gets an X-Axis, and it is a fixed 0 rather than a
                ' dimension value.
                If (DrawingInfo.ParametricName = "EyebrowFrench") Then
                    DrawingInfo.Parameters.Add("Frame X-Axis", 0.0F)
                End If

            Case "QuarterEyebrow"
                DrawingInfo.Parameters.Add("Frame Radius", window.Dimensions.GetDimensionValue("Frame Radius"))
                DrawingInfo.Parameters.Add("Frame X-Axis", window.Dimensions.GetDimensionValue("Frame X-Axis"))
                DrawingInfo.Parameters.Add("Frame Y-Axis", window.Dimensions.GetDimensionValue("Frame Y-Axis"))
            Case "Ellipse", "EllipseFrench"
                Select Case DrawingInfo.Shape
                    Case WindowTypes.HorizontalEllipse
                        ' A horizontal ellipse stores its radius point offset under the "Frame
                        ' Short Side" name, so consumers read it through that name.
                        DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Radius Point Offset"))
                    Case Else
                        DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))
                End Select
                DrawingInfo.Parameters.Add("Frame Minor Radius", window.Dimensions.GetDimensionValue("Frame Minor Radius"))
                DrawingInfo.Parameters.Add("Frame Major Radius", window.Dimensions.GetDimensionValue("Frame Major Radius"))

            Case "QuarterEllipse"
                DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))
                DrawingInfo.Parameters.Add("Frame Minor Radius", window.Dimensions.GetDimensionValue("Frame Minor Radius"))
                DrawingInfo.Parameters.Add("Frame Major Radius", window.Dimensions.GetDimensionValue("Frame Major Radius"))
            Case "FullOval"
                ' When the window is taller than wide, the minor and major values are swapped. For
                ' example, width 20, height 40, minor 10 and major 20 are stored as minor 20 and
                ' major 10.
                If (window.Dimensions.GetDimensionValue("Frame Width") < window.Dimensions.GetDimensionValue("Frame Height")) Then
                    DrawingInfo.Parameters.Add("Frame Minor Radius", window.Dimensions.GetDimensionValue("Frame Major Radius"))
                    DrawingInfo.Parameters.Add("Frame Major Radius", window.Dimensions.GetDimensionValue("Frame Minor Radius"))
                Else
                    DrawingInfo.Parameters.Add("Frame Minor Radius", window.Dimensions.GetDimensionValue("Frame Minor Radius"))
                    DrawingInfo.Parameters.Add("Frame Major Radius", window.Dimensions.GetDimensionValue("Frame Major Radius"))
                End If
            Case "GothicEyebrow"
                ' GothicPointTopLeft is the only GothicEyebrow shape that gets no short side.
                ' Every GothicEyebrow shape still gets a radius.
                If (DrawingInfo.Shape <> WindowTypes.GothicPointTopLeft) Then
                    DrawingInfo.Parameters.Add("Frame Short Side", window.Dimensions.GetDimensionValue("Frame Short Side"))
                End If
                DrawingInfo.Parameters.Add("Frame Radius", window.Dimensions.GetDimensionValue("Frame Radius"))

        End Select


    End Sub
End Class
