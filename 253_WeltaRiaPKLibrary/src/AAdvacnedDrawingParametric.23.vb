' Derives a parametric's measured values from its line and radius components: bounds, side
' lengths, radii, axes, pitch angle, facing and face dimensions. It can also re-identify the shape
' first, and it manages the tree of parent and child parametrics.
' RecalcuatePropertiesFromComponents zeroes every derived value and gathers extents and lengths
' over several passes of Me.Components. It then writes the results, hands off to
' RecalcuatePropertiesFromComponentsEllipticalShapes, and only afterwards applies shape-specific
' face dimensions and rounding. RecalculateBottomUp orders a batch of parametrics by depth, so the
' deepest recalculate first and each parent is then recalculated from its child. The remaining
' members walk ParentADP chains and child lists, process pending added and removed children, and
' filter the dimensions of the assigned item.
Option Strict On
Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements System.ComponentModel.INotifyPropertyChanged

#Region " Properties "
    'Parameters that are recalculated
    Public Overridable Sub RecalcuatePropertiesFromComponents()
        ' Every derived value starts at zero and Facing at UnSpecified, so any property the passes
        ' below never reach stays zero; for example, a drawing with no radius components ends with
        ' Radius, MajorRadius and MinorRadius all 0.
        StartX = 0
        StartY = 0
        Width = 0
        Height = 0
        ShortSide = 0
        TallSide = 0
        FaceDimension = 0
        VerticalFaceDimension = 0
        HorizontalFaceDimension = 0
        HorizontalDistance = 0
        HeadLength = 0
        Radius = 0
        MajorRadius = 0
        MinorRadius = 0
        HeadRadius = 0
        HeadMajorRadius = 0
        HeadMinorRadius = 0
        SillRadius = 0
        SillMajorRadius = 0
        SillMinorRadius = 0
        XAxis = 0
        YAxis = 0
        PitchAngle = 0
        SubMajorAxis = 0
        SubMinorAxis = 0
        Facing = FacingTypes.UnSpecified

        ' Shape is recalculated before any measurement, so the later shape checks
        ' (RectHalfOvalOutRectHalfOvalIn, the arch and angle cases, the elliptical adjustments)
        ' see the new shape, while the TruncatedHipStile check reads OriginalShape instead.
        If Me.AutoCalculateShape = True Then
            Me.Shape = RecalculateShapeFromComponents()
        End If

        'Stores the max extents for all components.
        Dim MaxBoundsLeft As Double = Double.MaxValue
        ' Each minimum starts at Double.MaxValue and each maximum at Double.MinValue, so the first
        ' real value always replaces it and a sentinel left untouched later means no component
        ' contributed.
        Dim MaxBoundsBottom As Double = Double.MaxValue
        Dim MaxBoundsRight As Double = Double.MinValue
        Dim MaxBoundsTop As Double = Double.MinValue

        'Stores the extents set by the line components.
        Dim LineBoundsLeft As Double = Double.MaxValue
        ' Line and radius extents are kept apart so the two can be compared after the loop; each
        ' is written only when that component also moves the overall extent at that point in the
        ' loop.
        Dim LineBoundsBottom As Double = Double.MaxValue
        Dim LineBoundsRight As Double = Double.MinValue
        Dim LineBoundsTop As Double = Double.MinValue

        'Stores the extents set by the radius components.
        Dim RadiusBoundsLeft As Double = Double.MaxValue
        Dim RadiusBoundsBottom As Double = Double.MaxValue
        Dim RadiusBoundsRight As Double = Double.MinValue
        Dim RadiusBoundsTop As Double = Double.MinValue

        Dim FallbackHorizontalDistance As Double = Double.MaxValue

        Dim ShortSideMinValue As Double = Double.MaxValue
        Dim ShortSideMaxValue As Double = Double.MinValue

        Dim OuterSideLength As Double = Double.MinValue

        Dim RadiusMinValue As Double = Double.MaxValue
        Dim RadiusMaxValue As Double = Double.MinValue

        Dim SillRadiusMinValue As Double = Double.MaxValue
        Dim SillRadiusMaxValue As Double = Double.MinValue

        Dim HeadRadiusMinValue As Double = Double.MaxValue
        Dim HeadRadiusMaxValue As Double = Double.MinValue

        ' Both start at Double.MaxValue because both are reduced toward the smallest candidate
        ' later: the first ends as the smaller of Height and ShortSide, the second as Width.
        Dim GlobalFaceDimensionMaxValue As Double = Double.MaxValue
        Dim GlobalFaceDimensionMinValue As Double = Double.MaxValue

        Dim PitchAngleMax As Double = 0

        Dim FacingTotal As FacingTypes = FacingTypes.UnSpecified

        ' Counts of components whose GetFacing reports Interior or Exterior; a majority decides
        ' Facing, a tie falls back to vertex positions, and when both counts are zero the
        ' outer-vertex method in the Else branch is used instead.
        Dim RectangleFacesInteriorCount As Integer = 0
        Dim RectangleFacesExteriorCount As Integer = 0

        For Each PrimaryComponent In Me.Components
            Select Case PrimaryComponent.ComponentType
                Case ComponentTypes.Line
                    'Bounds and pitch angle from line components
                    Dim CurrentLineComponent As LineComponent = DirectCast(PrimaryComponent, LineComponent)

                    'Get the Max Bounds for Left Line Components
                    If PrimaryComponent.StartPoint.X < MaxBoundsLeft Then
                        MaxBoundsLeft = PrimaryComponent.StartPoint.X
                        LineBoundsLeft = PrimaryComponent.StartPoint.X
                    End If
                    If PrimaryComponent.EndPoint.X < MaxBoundsLeft Then
                        MaxBoundsLeft = PrimaryComponent.EndPoint.X
                        LineBoundsLeft = PrimaryComponent.EndPoint.X
                    End If

                    'Get the Max Bounds for Bottom Line Components
                    If PrimaryComponent.StartPoint.Y < MaxBoundsBottom Then
                        MaxBoundsBottom = PrimaryComponent.StartPoint.Y
                        LineBoundsBottom = PrimaryComponent.StartPoint.Y
                    End If
                    If PrimaryComponent.EndPoint.Y < MaxBoundsBottom Then
                        MaxBoundsBottom = PrimaryComponent.EndPoint.Y
                        LineBoundsBottom = PrimaryComponent.EndPoint.Y
                    End If

                    'Get the Max Bounds for Right Line Components
                    If PrimaryComponent.StartPoint.X > MaxBoundsRight Then
                        MaxBoundsRight = PrimaryComponent.StartPoint.X
                        LineBoundsRight = PrimaryComponent.StartPoint.X
                    End If
                    If PrimaryComponent.EndPoint.X > MaxBoundsRight Then
                        MaxBoundsRight = PrimaryComponent.EndPoint.X
                        LineBoundsRight = PrimaryComponent.EndPoint.X
                    End If

                    'Get the Max Bounds for Top Line Components
                    If PrimaryComponent.StartPoint.Y > MaxBoundsTop Then
                        MaxBoundsTop = PrimaryComponent.StartPoint.Y
                        LineBoundsTop = PrimaryComponent.StartPoint.Y
                    End If
                    If PrimaryComponent.EndPoint.Y > MaxBoundsTop Then
                        MaxBoundsTop = PrimaryComponent.EndPoint.Y
                        LineBoundsTop = PrimaryComponent.EndPoint.Y
                    End If

                    ' Pitch is the steepest line found, as Math.Atan of the absolute slope in
                    ' radians; a slope of 1 gives about 0.785, and a slope of -0.5 counts the same
                    ' as 0.5, about 0.464.
                    PitchAngleMax = Math.Max(Math.Atan(Math.Abs(CurrentLineComponent.SlopeValue)), PitchAngleMax)
                Case ComponentTypes.Radius
                    'Bounds from arc components
                    Dim CurrentRadiusComponent As RadiusComponent = DirectCast(PrimaryComponent, RadiusComponent)
                    ' An arc contributes its whole bounding box from GetBounds rather than its end
                    ' points, so a bulging arc can push an extent past every line end.
                    Dim RadBounds As BoundsD = CurrentRadiusComponent.GetBounds()

                    If RadBounds.Left < MaxBoundsLeft Then
                        MaxBoundsLeft = RadBounds.Left
                        RadiusBoundsLeft = RadBounds.Left
                    End If
                    If RadBounds.Bottom < MaxBoundsBottom Then
                        MaxBoundsBottom = RadBounds.Bottom
                        RadiusBoundsBottom = RadBounds.Bottom
                    End If
                    If RadBounds.Right > MaxBoundsRight Then
                        MaxBoundsRight = RadBounds.Right
                        RadiusBoundsRight = RadBounds.Right
                    End If
                    If RadBounds.Top > MaxBoundsTop Then
                        MaxBoundsTop = RadBounds.Top
                        RadiusBoundsTop = RadBounds.Top
                    End If
            End Select
        Next

        ' When an arc and a line reach the same edge within 0.001 the line value wins, so tiny arc
        ' rounding does not change the size; an arc right edge of 10.0004 beside a line end at
        ' 10.0 leaves MaxBoundsRight at 10.0.
        If GeneralMath.EqualWithinTolerance(RadiusBoundsLeft, LineBoundsLeft, 0.001) Then MaxBoundsLeft = LineBoundsLeft
        If GeneralMath.EqualWithinTolerance(RadiusBoundsBottom, LineBoundsBottom, 0.001) Then MaxBoundsBottom = LineBoundsBottom
        If GeneralMath.EqualWithinTolerance(RadiusBoundsRight, LineBoundsRight, 0.001) Then MaxBoundsRight = LineBoundsRight
        If GeneralMath.EqualWithinTolerance(RadiusBoundsTop, LineBoundsTop, 0.001) Then MaxBoundsTop = LineBoundsTop

        ' Positions and sizes are only written when some component set the matching extent, so
        ' with no components StartX, StartY, Width and Height stay 0; Width is right minus left,
        ' e.g. left 2 and right 14 give 12.
        If MaxBoundsLeft < Double.MaxValue Then StartX = MaxBoundsLeft
        If MaxBoundsBottom < Double.MaxValue Then StartY = MaxBoundsBottom
        If MaxBoundsLeft < Double.MaxValue And MaxBoundsRight > Double.MinValue Then Width = MaxBoundsRight - MaxBoundsLeft
        If MaxBoundsBottom < Double.MaxValue And MaxBoundsTop > Double.MinValue Then Height = MaxBoundsTop - MaxBoundsBottom

        ' Angles up to 0.0001 radians are treated as flat and leave PitchAngle at 0.
        If PitchAngleMax > 0.0001 Then
            PitchAngle = PitchAngleMax
        End If

        'Will store x values 
        Dim VerticalLeftX As Double = Double.MinValue
        Dim VerticalRightX As Double = Double.MinValue

        For Each primaryComponent In Me.Components
            Select Case primaryComponent.ComponentType
                Case ComponentTypes.Line
                    'Facing and properties that refer to line components
                    Dim CurrentLineComponentPass As LineComponent = DirectCast(primaryComponent, LineComponent)

                    'Line Components
                    Select Case CurrentLineComponentPass.GetLineOrientation
                        Case LineComponent.LineComponentOrientations.Horizontal
                            Select Case CurrentLineComponentPass.ComponentLocation
                                Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                                    ' The shortest horizontal head line becomes the fallback head
                                    ' length, e.g. head lines of 24 and 18 give 18.
                                    If CurrentLineComponentPass.Length < FallbackHorizontalDistance Then
                                        FallbackHorizontalDistance = CurrentLineComponentPass.Length
                                    End If
                            End Select
                        Case LineComponent.LineComponentOrientations.Vertical
                            ' Vertical lines at any location feed both the shortest side (the
                            ' ShortSide candidate) and the longest side (TallSide).
                            If CurrentLineComponentPass.Length < ShortSideMinValue Then ShortSideMinValue = CurrentLineComponentPass.Length
                            If CurrentLineComponentPass.Length > ShortSideMaxValue Then ShortSideMaxValue = CurrentLineComponentPass.Length
                    End Select
                    Select Case OriginalShape
                        Case ExtendedShapes.TruncatedHipStile
                            If CurrentLineComponentPass.ComponentLocation = ComponentLocations.LeftSide Then
                                VerticalLeftX = CurrentLineComponentPass.EndPoint.X
                            ElseIf CurrentLineComponentPass.ComponentLocation = ComponentLocations.RightSide Then
                                VerticalRightX = CurrentLineComponentPass.StartPoint.X
                            End If
                            ' Once both sides are known, their horizontal gap caps the fallback; a
                            ' left side ending at X 2 and a right side starting at X 8 give 6,
                            ' which replaces any head line longer than 6.
                            If VerticalLeftX > Double.MinValue AndAlso VerticalRightX > Double.MinValue AndAlso FallbackHorizontalDistance > VerticalRightX - VerticalLeftX Then
                                FallbackHorizontalDistance = VerticalRightX - VerticalLeftX
                            End If
                    End Select
                Case ComponentTypes.Radius
                    'Facing and properties that refer to arc components
                    Dim CurrentRadiusComponentPass As RadiusComponent = DirectCast(primaryComponent, RadiusComponent)

                    'Radius Components
                    If CurrentRadiusComponentPass.Radius > RadiusMaxValue Then RadiusMaxValue = CurrentRadiusComponentPass.Radius
                    If CurrentRadiusComponentPass.Radius < RadiusMinValue Then RadiusMinValue = CurrentRadiusComponentPass.Radius
                    If CurrentRadiusComponentPass.ComponentLocation = ComponentLocations.Head OrElse CurrentRadiusComponentPass.ComponentLocation = ComponentLocations.LeftHead OrElse CurrentRadiusComponentPass.ComponentLocation = ComponentLocations.RightHead Then
                        If CurrentRadiusComponentPass.Radius > HeadRadiusMaxValue Then HeadRadiusMaxValue = CurrentRadiusComponentPass.Radius
                        If CurrentRadiusComponentPass.Radius < HeadRadiusMinValue Then HeadRadiusMinValue = CurrentRadiusComponentPass.Radius
                    ElseIf CurrentRadiusComponentPass.ComponentLocation = ComponentLocations.Sill OrElse CurrentRadiusComponentPass.ComponentLocation = ComponentLocations.LeftSill OrElse CurrentRadiusComponentPass.ComponentLocation = ComponentLocations.RightSill Then
                        If CurrentRadiusComponentPass.Radius > SillRadiusMaxValue Then SillRadiusMaxValue = CurrentRadiusComponentPass.Radius
                        If CurrentRadiusComponentPass.Radius < SillRadiusMinValue Then SillRadiusMinValue = CurrentRadiusComponentPass.Radius
                    End If
            End Select

            ' Facing is counted for every component, lines and arcs alike, since this check sits
            ' outside the type Select.
            Dim compfacing As FacingTypes = primaryComponent.GetFacing()
            Select Case compfacing
                Case FacingTypes.Interior
                    RectangleFacesInteriorCount += 1
                Case FacingTypes.Exterior
                    RectangleFacesExteriorCount += 1
            End Select
        Next

        If RectangleFacesInteriorCount > 0 Or RectangleFacesExteriorCount > 0 Then
            'This is only used for a rectangular member with no facing property on the line components
            If RectangleFacesInteriorCount > RectangleFacesExteriorCount Then
                FacingTotal = FacingTypes.Interior
            ElseIf RectangleFacesExteriorCount > RectangleFacesInteriorCount Then
                FacingTotal = FacingTypes.Exterior
            Else
                ' Equal counts compare the lowest points at the left and right: a right side more
                ' than 0.001 higher means Interior, a left side more than 0.001 higher means
                ' Exterior. Level bottoms let the top corners decide the same way, and if those
                ' are level too FacingTotal stays UnSpecified.
                Dim verticies() = Me.GetAllVerticies()

                Dim lowl = DrawingHelpers.GetLeftBottomPoint(verticies)
                Dim lowr = DrawingHelpers.GetRightBottomPoint(verticies)
                If lowr.Y > lowl.Y + 0.001 Then
                    FacingTotal = FacingTypes.Interior
                Else
                    If lowl.Y > lowr.Y + 0.001 Then
                        FacingTotal = FacingTypes.Exterior
                    Else
                        'Equal check the top as well
                        Dim topl = DrawingHelpers.GetLeftTopPoint(verticies)
                        Dim topr = DrawingHelpers.GetRightTopPoint(verticies)
                        If topr.Y > topl.Y + 0.001 Then
                            FacingTotal = FacingTypes.Interior
                        ElseIf topl.Y > topr.Y + 0.001 Then
                            FacingTotal = FacingTypes.Exterior
                        End If
                    End If
                End If
            End If
        Else
            'This is used for line components either centered on the element (measured as points on centerline) 
            'or for round sections
            Dim vert = PointD.Empty
            Dim vert2 = PointD.Empty
            Dim vert3 = PointD.Empty
            Dim vert4 = PointD.Empty

            'Get only the outside verticies so that point on centerline lines do not affect value
            Dim ActualVerticies() = Me.GetAllVerticies(True, 10)

            ' The midpoint StartX + Width / 2 used below relies on StartX and Width having been
            ' set earlier in this method, so this block must stay after the bounds are written.
            vert = DrawingHelpers.GetTopLeftPoint(ActualVerticies)
            vert2 = DrawingHelpers.GetTopRightPoint(ActualVerticies)

            vert3 = DrawingHelpers.GetBottomLeftPoint(ActualVerticies)
            vert4 = DrawingHelpers.GetBottomRightPoint(ActualVerticies)
            ' When top-left and top-right are the same point (within 0.001 on both axes), the side
            ' of the midpoint decides: with StartX 0 and Width 10, a point at X 3 is Exterior and
            ' at X 7 Interior. Otherwise the higher top corner decides, left higher meaning
            ' Interior, with no tolerance on that Y comparison.
            If (vert <> PointD.Empty Or vert2 <> PointD.Empty) Then
                If Math.Abs(vert.X - vert2.X) < 0.001 And Math.Abs(vert.Y - vert2.Y) < 0.001 Then
                    If vert.X + 0.001 < Me.StartX + (Me.Width / 2) Then
                        FacingTotal = FacingTypes.Exterior
                    ElseIf vert.X - 0.001 > Me.StartX + (Me.Width / 2) Then
                        FacingTotal = FacingTypes.Interior
                    End If
                ElseIf vert.Y > vert2.Y Then
                    FacingTotal = FacingTypes.Interior
                ElseIf vert2.Y > vert.Y Then
                    FacingTotal = FacingTypes.Exterior
                Else
                    ' Level tops fall through to the bottom corners with the opposite mapping: a
                    ' single bottom point left of the midpoint is Interior and a higher
                    ' bottom-left is Exterior. If both top corners are PointD.Empty, FacingTotal
                    ' stays UnSpecified.
                    If vert3 <> PointD.Empty Or vert4 <> PointD.Empty Then
                        If Math.Abs(vert3.X - vert4.X) < 0.001 And Math.Abs(vert3.Y - vert4.Y) < 0.001 Then
                            If vert3.X < Me.StartX + (Me.Width / 2) Then
                                FacingTotal = FacingTypes.Interior
                            ElseIf vert3.X > Me.StartX + (Me.Width / 2) Then
                                FacingTotal = FacingTypes.Exterior
                            End If
                        ElseIf vert3.Y > vert4.Y Then
                            FacingTotal = FacingTypes.Exterior
                        ElseIf vert4.Y > vert3.Y Then
                            FacingTotal = FacingTypes.Interior
                        End If
                    End If
                End If
            End If
        End If

        ' For this shape ShortSideMinValue is rebuilt from vertical lines only (start and end X
        ' within 0.001), using the facing just decided. For Interior or UnSpecified, the left side
        ' lying exactly on StartX gives OuterSideLength; Exterior uses the right side exactly on
        ' StartX + Width.
        If Me.Shape = ExtendedShapes.RectHalfOvalOutRectHalfOvalIn Then
            ShortSideMinValue = Double.MaxValue
            For Each primaryComponent In Me.Components
                Dim compType = primaryComponent.ComponentType
                If compType = ComponentTypes.Line Then
                    Dim cLine = DirectCast(primaryComponent, LineComponent)
                    Select Case FacingTotal
                        Case FacingTypes.Interior, FacingTypes.UnSpecified
                            If Math.Abs(primaryComponent.StartPoint.X - primaryComponent.EndPoint.X) < 0.001 Then
                                'line is a vertical line
                                Select Case primaryComponent.ComponentLocation
                                    Case ComponentLocations.LeftSide
                                        ' A left side line not on the outer edge sets
                                        ' ShortSideMinValue directly rather than through the
                                        ' minimum check used for other locations; the comparison
                                        ' with StartX is exact, with no tolerance.
                                        If primaryComponent.StartPoint.X = Me.StartX Then
                                            OuterSideLength = cLine.Length
                                        Else
                                            ShortSideMinValue = cLine.Length
                                        End If
                                    Case Else
                                        If cLine.Length < ShortSideMinValue Then ShortSideMinValue = cLine.Length
                                End Select

                            End If
                        Case FacingTypes.Exterior
                            If Math.Abs(primaryComponent.StartPoint.X - primaryComponent.EndPoint.X) < 0.001 Then
                                'line is a vertical line
                                Select Case primaryComponent.ComponentLocation
                                    Case ComponentLocations.RightSide
                                        If primaryComponent.StartPoint.X = Me.StartX + Me.Width Then
                                            OuterSideLength = cLine.Length
                                        Else
                                            ShortSideMinValue = cLine.Length
                                        End If
                                    Case Else
                                        If cLine.Length < ShortSideMinValue Then ShortSideMinValue = cLine.Length
                                End Select

                            End If
                    End Select
                End If
            Next
        End If

        'We need to calculate head length AFTER the shape because for round face members with a vertical line 
        'this gives us a head length calculation which we do not want (ElementB in particular)
        If FallbackHorizontalDistance < Double.MaxValue Then
            HeadLength = FallbackHorizontalDistance
            ' HorizontalDistance is only kept when it differs from the full width; with Width 30,
            ' a head line of 24 sets both HeadLength and HorizontalDistance to 24, while a head
            ' line of 30 sets HeadLength only.
            If Math.Abs(Me.Width - FallbackHorizontalDistance) > 0.001 Then
                HorizontalDistance = FallbackHorizontalDistance
            End If
        End If

        ' Likewise ShortSide is only kept when it is not the full height, so a rectangle whose
        ' shortest vertical line equals Height keeps ShortSide 0.
        If ShortSideMinValue < Double.MaxValue AndAlso Math.Abs(ShortSideMinValue - Me.Height) > 0.001 Then
            ShortSide = ShortSideMinValue
        End If

        ' TallSide takes the longest vertical line whether or not it equals Height.
        If ShortSideMaxValue > Double.MinValue Then
            TallSide = ShortSideMaxValue
        End If

        If RadiusMinValue < Double.MaxValue Then
            Radius = RadiusMinValue
        End If

        ' Head and sill radii split into major (largest) and minor (smallest), with HeadRadius and
        ' SillRadius equal to the minor value; head radii 12 and 15 give HeadMajorRadius 15 and
        ' HeadRadius and HeadMinorRadius 12.
        If HeadRadiusMaxValue > Double.MinValue Then
            HeadMajorRadius = HeadRadiusMaxValue
        End If
        If HeadRadiusMinValue < Double.MaxValue Then
            HeadRadius = HeadRadiusMinValue
            HeadMinorRadius = HeadRadiusMinValue
        End If

        If SillRadiusMaxValue > Double.MinValue Then
            SillMajorRadius = SillRadiusMaxValue
        End If
        If SillRadiusMinValue < Double.MaxValue Then
            SillRadius = SillRadiusMinValue
            SillMinorRadius = SillRadiusMinValue
        End If

        ' VerticalFaceDimension ends as the smaller positive value of Height and ShortSide, e.g.
        ' Height 5 and ShortSide 3 give 3. For RectHalfOvalOutRectHalfOvalIn, a ShortSide that
        ' wins takes OuterSideLength instead. HorizontalFaceDimension is Width when Width is
        ' positive.
        If Me.Height > 0 And Me.Height < GlobalFaceDimensionMaxValue Then GlobalFaceDimensionMaxValue = Me.Height
        If Me.Width > 0 And Me.Width < GlobalFaceDimensionMinValue Then GlobalFaceDimensionMinValue = Me.Width
        If Me.ShortSide > 0 And Me.ShortSide < GlobalFaceDimensionMaxValue Then
            GlobalFaceDimensionMaxValue = Me.ShortSide
            If Me.Shape = ExtendedShapes.RectHalfOvalOutRectHalfOvalIn Then GlobalFaceDimensionMaxValue = OuterSideLength
        End If

        If GlobalFaceDimensionMaxValue < Double.MaxValue Then
            VerticalFaceDimension = GlobalFaceDimensionMaxValue
        End If
        If GlobalFaceDimensionMinValue < Double.MaxValue Then
            HorizontalFaceDimension = GlobalFaceDimensionMinValue
        End If

        ' The axes come from the center of the largest arc (radius within 0.001 of
        ' RadiusMaxValue); when several arcs tie, the last one in component order sets XAxis and
        ' YAxis, and without radius components both stay 0.
        For Each primaryComponent In Me.Components
            If primaryComponent.ComponentType = ComponentTypes.Radius Then
                Dim rad As RadiusComponent = DirectCast(primaryComponent, RadiusComponent)
                If Math.Abs(rad.Radius - RadiusMaxValue) < 0.001 Then
                    Me.XAxis = rad.CenterPoint.X
                    Me.YAxis = rad.CenterPoint.Y

                End If
            End If
        Next

        If RadiusMaxValue > Double.MinValue Then
            MajorRadius = RadiusMaxValue
        End If

        If RadiusMinValue < Double.MaxValue Then
            MinorRadius = RadiusMinValue
        End If

        Me.Facing = FacingTotal

        ' Runs after the generic radii, axes and Facing are written, because for fixed-center
        ' elliptical shapes it overrides MajorRadius, MinorRadius, the axes, some head and sill
        ' radii and FaceDimension. It runs before the rounding below, so its FaceDimension is
        ' rounded too.
        RecalcuatePropertiesFromComponentsEllipticalShapes()

        Select Case Me.Shape
            Case ExtendedShapes.ArchOutArchIn, ExtendedShapes.InvArchOutInvArchIn, ExtendedShapes.AsymmetricalArchOutArchIn, ExtendedShapes.QuarterArchOutQuarterArchIn
                'For ArchOutInvArchIn shapes the FaceDimension we want is actually the amount the Radius varies
                'between the outer major radius and the inner major radius. 
                'Therefore the faceDimension is the smallest amount of radius change from radius component to
                'radius component
                Dim FallbackRadiusMin As Double = Double.MaxValue
                Dim FallbackRadiusMax As Double = Double.MinValue
                For Each curComp In Me.Components
                    If curComp.ComponentType = ComponentTypes.Radius Then
                        If (CType(curComp, RadiusComponent)).Radius < FallbackRadiusMin Then
                            FallbackRadiusMin = (CType(curComp, RadiusComponent)).Radius
                        End If
                        If (CType(curComp, RadiusComponent)).Radius > FallbackRadiusMax Then
                            FallbackRadiusMax = (CType(curComp, RadiusComponent)).Radius
                        End If
                    End If
                Next
                FaceDimension = FallbackRadiusMax - FallbackRadiusMin
            Case ExtendedShapes.AngleOutAngleIn, ExtendedShapes.AngleRectOutAngleIn
                ' For angled shapes dTallSide is scaled by the cosine of PitchAngle in radians; a
                ' PitchAngle of about 0.5236 with dTallSide 4 gives about 3.464.
                FaceDimension = Math.Cos(PitchAngle) * Me.dTallSide
        End Select

        ' Only HeadLength, ShortSide and FaceDimension are rounded, to the nearest step given by
        ' GetGenericLinePrecision; every other derived value keeps full precision.
        HeadLength = MathHelpers.Round(HeadLength, GetGenericLinePrecision(), GeneralMath.RoundDirection.Nearest)
        ShortSide = MathHelpers.Round(ShortSide, GetGenericLinePrecision(), GeneralMath.RoundDirection.Nearest)
        FaceDimension = MathHelpers.Round(FaceDimension, GetGenericLinePrecision(), GeneralMath.RoundDirection.Nearest)
    End Sub

    ''' <summary>
    ''' Refines radii and axes using the four-item tuple from
    ''' EllipseCalculator.GetXYEllipseRadiiComponents (head, sill, left and right components, any of
    ''' which can be Nothing); for shapes not flagged by MajorAndMinorRadiusIsFixedLocation it
    ''' changes nothing.
    ''' </summary>
    Private Sub RecalcuatePropertiesFromComponentsEllipticalShapes()
        'Update major/minor radius based on the center point of the elliptical component. This only applies
        'To shapes where the center point of ellipse is located on ht ccenterline of the member which is why
        'this is excluded from validFor...()
        'Adjust radius based on where two radius components are fixed.
        'Fixed left/right (Sills) X Axis, X Minor Radius
        'Fixed up/down (Heads) Y Axis, Y Major Radius
        If Not MathHelpers.EllipseCalculator.MajorAndMinorRadiusIsFixedLocation(Shape) Then Exit Sub

        Dim fixedRadiusComps = MathHelpers.EllipseCalculator.GetXYEllipseRadiiComponents(Me)
        Dim fixedRadiusCompHeadY = fixedRadiusComps.Item1 'Head for Y fixed
        Dim fixedRadiusCompSillY = fixedRadiusComps.Item2 'Sill for Y Minor 
        Dim fixedRadiusCompLeftX = fixedRadiusComps.Item3 'Left side for X Fixed
        Dim fixedRadiusCompRightX = fixedRadiusComps.Item4 'Right side for X Major 

        ' Left and right components take priority, giving MinorRadius and YAxis from the left and
        ' MajorRadius and XAxis from the right; SillMinorRadius and SillMajorRadius are only
        ' replaced when the earlier pass already found a sill radius above 0.
        If fixedRadiusCompLeftX IsNot Nothing Then
            MinorRadius = fixedRadiusCompLeftX.Radius
            YAxis = fixedRadiusCompLeftX.CenterPoint.Y
            If SillMinorRadius > 0 Then SillMinorRadius = fixedRadiusCompLeftX.Radius
        End If

        If fixedRadiusCompRightX IsNot Nothing Then
            MajorRadius = fixedRadiusCompRightX.Radius
            XAxis = fixedRadiusCompRightX.CenterPoint.X
            If SillMajorRadius > 0 Then SillMajorRadius = fixedRadiusCompRightX.Radius
        End If

        ' The head component supplies MinorRadius and YAxis only when no left component exists,
        ' and replaces HeadMinorRadius only if a head radius was found earlier.
        If fixedRadiusCompHeadY IsNot Nothing Then
            If fixedRadiusCompLeftX Is Nothing Then
                'Set Y Minor Radius if Not already set First X Minor.
                MinorRadius = fixedRadiusCompHeadY.Radius
                YAxis = fixedRadiusCompHeadY.CenterPoint.Y
            End If
            If HeadMinorRadius > 0 Then HeadMinorRadius = fixedRadiusCompHeadY.Radius
        End If

        ' The sill component mirrors this for MajorRadius and XAxis when no right component
        ' exists, and its radius replaces HeadMajorRadius when that is above 0.
        If fixedRadiusCompSillY IsNot Nothing Then
            If fixedRadiusCompRightX Is Nothing Then
                MajorRadius = fixedRadiusCompSillY.Radius
                XAxis = fixedRadiusCompSillY.CenterPoint.X
            End If
            If HeadMajorRadius > 0 Then HeadMajorRadius = fixedRadiusCompSillY.Radius
        End If

        ' For these shapes the face is the gap between the head and sill major radii, e.g. 30 and
        ' 26 give 4; RecalcuatePropertiesFromComponents rounds this value afterwards.
        Select Case Shape
            Case ExtendedShapes.EllipticalEyebrowOutEllipseIn, ExtendedShapes.ArchOutEllipseIn, ExtendedShapes.QuarterArchOutQuarterEllipseIn, ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn, ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn
                FaceDimension = HeadMajorRadius - SillMajorRadius
        End Select
    End Sub

    ''' <summary>
    ''' Returns the current Shape unchanged when there are no components; otherwise the result
    ''' starts as NotSpecified and is only replaced by a match.
    ''' </summary>
    Protected Overridable Function RecalculateShapeFromComponents() As ExtendedShapes
        Dim returnShape As ExtendedShapes = Me.Shape
        If Me.Components.Count > 0 Then
            returnShape = ExtendedShapes.NotSpecified
            ' The rail list tries rail shapes first and falls back to standard shapes, taking the
            ' first match in each list. Any other lookup list compares a definition built from
            ' this object against every standard definition, passing the current Shape to
            ' GetMatchingShape.
            Select Case Me.ShapeLookupList
                Case TwoDimensionalShapeMetadataLists.RailList
                    Dim md As TwoDimensionalShapeMetadata = TwoDimensionalShapeMetadata.GenerateMetadataInformation(Me)
                    Dim matchList As List(Of ExtendedShapes) = md.GetMatchedRailExtendedShapes()
                    If matchList.Count > 0 Then
                        returnShape = matchList(0)
                    Else
                        matchList = md.GetMatchedStandardExtendedShapes()
                        If matchList.Count > 0 Then
                            returnShape = matchList(0)
                        End If
                    End If
                Case Else
                    Dim shapeFactory As New ShapeDefinitionFactory
                    Dim comparer As New ShapeDefinitionComparer

                    Dim adpShapeDefinition = shapeFactory.GenerateDefinitionFromADP(Me)

                    Dim adpAllSupportedShapes = shapeFactory.GenerateStandardShapeDefinitions()

                    returnShape = comparer.GetMatchingShape(adpShapeDefinition, adpAllSupportedShapes, Me.Shape)
            End Select
        End If

        Return returnShape
    End Function

#Region "Methods"

    ''' <summary>
    ''' The base version always allows recalculation; subclasses override it to block it.
    ''' </summary>
    Public Overridable Function IsValidToRecalculate() As Boolean
        'Override for pre-shape recalcs on sub-properties.
        'For example - windows set as hip faces.
        Return True
    End Function

    ''' <summary>
    ''' With no shape chosen, a recalculation is attempted only if there are components to identify
    ''' one from; with a shape chosen, only when none of the measurements that shape requires is
    ''' unavailable.
    ''' </summary>
    Public Function IsShapeValidToRecalculate() As Boolean
        'Only recalculate the shape and properties on the shape when a shape is selected
        'If the shape is not selected AND there are no components, do not update the dimensions
        Dim shapeCalcAttempt As Boolean = False
        If (Me.Shape = ExtendedShapes.NotSpecified) Then
            If (Me.Components.Count > 0) Then
                shapeCalcAttempt = True
            End If
        Else
            Dim requiredMeasurements = GetMeasurementTypesForShape(Me.Shape)
            Dim UnavailableDim = GetUnavailableDimensionsList(requiredMeasurements)

            If UnavailableDim.Count = 0 Then
                shapeCalcAttempt = True
            End If
        End If
        Return shapeCalcAttempt
    End Function

    'Used by ADPS which cannot recaclulate from the top down
    'ADPS recalculate externaly by CUstomerOption and may have a drawingby that is not the one parenting it.
    Public Shared Sub RecalculateBottomUp(sources As List(Of AAdvacnedDrawingParametric))
        ' An empty list does nothing, and a single source recalculates through the ordinary
        ' Recalculate call with its parent link left in place.
        If sources.Count = 0 Then Exit Sub
        If sources.Count = 1 Then
            sources(0).Recalculate()
            Exit Sub
        End If
        'Since we are bypassing the logic in calculate BY the load order we must confirm that 
        'Calculating all ADP and on the same object from bottom to top and the most recently calculated
        'source is used last
        Dim allByDepth As New List(Of List(Of BottomUpHelper))
        Dim allSourcesSet As New Dictionary(Of AAdvacnedDrawingParametric, BottomUpHelper)

        Dim bu As BottomUpHelper
        For Each curSource In sources
            bu = Nothing
            ' A source already present, whether listed twice or added earlier as another source's
            ' ancestor, becomes a source of its own change (FromCurrent) but keeps its depth and
            ' list position.
            If allSourcesSet.TryGetValue(curSource, bu) Then
                bu.Direction = RecalculationDirections.FromCurrent
                bu.Source = curSource
                bu.LastSource = curSource
            Else
                Dim i As Integer = 0
                Dim curParent = curSource.ParentADP
                While Not curParent Is Nothing
                    i += 1
                    curParent = curParent.ParentADP
                End While
                ' Grows allByDepth so that index i exists; when the list is already long enough
                ' the loop does not run.
                For j As Integer = allByDepth.Count To i
                    allByDepth.Add(New List(Of BottomUpHelper))
                Next

                bu = New BottomUpHelper
                bu.ADP = curSource
                bu.Depth = i
                bu.Direction = RecalculationDirections.FromCurrent
                bu.Source = curSource
                bu.LastSource = curSource

                allSourcesSet.Add(curSource, bu)
                allByDepth(i).Add(bu)

                ' Ancestors not yet known are added with no Source, one depth less each. The walk
                ' stops at the first known ancestor, whose own ancestors were added when it was.
                curParent = curSource.ParentADP
                While Not curParent Is Nothing AndAlso Not allSourcesSet.ContainsKey(curParent)
                    i -= 1
                    bu = New BottomUpHelper
                    bu.ADP = curParent
                    bu.Depth = i
                    allSourcesSet.Add(curParent, bu)
                    allByDepth(i).Add(bu)
                    curParent = curParent.ParentADP
                End While
            End If
        Next

        ' Deepest level first, so children recalculate before parents. Example: sources [C, B],
        ' where C's parent is B and B's parent is A, place C at depth 2, B at 1 and A at 0. C
        ' recalculates first, B keeps its own FromCurrent request, then A recalculates FromChild
        ' with Source and LastSource B.
        For i As Integer = allByDepth.Count - 1 To 0 Step -1
            For Each toCalculate In allByDepth(i)
                ' Ancestors that no processed child has marked are skipped.
                If toCalculate.Source Is Nothing Then Continue For
                Dim curParent = toCalculate.ADP.ParentADP
                Try
                    'Exploit logic in calculate to prevent an ADP from calling its parent's recalculate
                    toCalculate.ADP.ParentADP = Nothing
                    toCalculate.ADP.Recalculate(toCalculate.Source, toCalculate.LastSource, toCalculate.Direction)
                Finally
                    ' Finally restores the parent link even if Recalculate throws.
                    toCalculate.ADP.ParentADP = curParent
                End Try

                Dim pbu As BottomUpHelper = Nothing
                ' The first child at a level to reach a parent schedules it FromChild; later
                ' siblings, and parents that were sources themselves, leave the existing request
                ' unchanged.
                If Not curParent Is Nothing AndAlso allSourcesSet.TryGetValue(curParent, pbu) AndAlso pbu.Source Is Nothing Then
                    pbu.Source = toCalculate.Source
                    pbu.LastSource = toCalculate.ADP
                    pbu.Direction = RecalculationDirections.FromChild
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Goes through the overridable GetChildADPs, so the result depends on the subclass; the base
    ''' version returns an empty array.
    ''' </summary>
    Public Function GetAllChildADPs() As AAdvacnedDrawingParametric()
        'Recursively extract all parametrics from down the tree. Should only be called internally by code.
        Return GetChildADPs(True)
    End Function

    Public Overridable Function GetChildADPs(SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Return New AAdvacnedDrawingParametric() {}
    End Function

    ''' <summary>
    ''' The base version matches nothing; subclasses override the comparison.
    ''' </summary>
    Public Overridable Function MatchToADP(ByVal TargetADP As AAdvacnedDrawingParametric) As Boolean
        Return False
    End Function

    Public Overridable Sub CreateChildADPs()
        ' no default behavoir
    End Sub

    ''' <summary>
    ''' Me is included first when CheckCurrent is set and it matches, followed by every matching
    ''' descendant from the recursive search.
    ''' </summary>
    Public Function GetChildADPsBySubUnitType(ByVal TargetType As SubUnitTypes, ByVal CheckCurrent As Boolean) As AAdvacnedDrawingParametric()
        Dim ReturnList As New Generic.List(Of AAdvacnedDrawingParametric)
        If CheckCurrent AndAlso SubUnitType = TargetType Then ReturnList.Add(Me)
        For Each child In Me.GetAllChildADPs
            If child.SubUnitType = TargetType Then ReturnList.Add(child)
        Next
        Return ReturnList.ToArray
    End Function

    ''' <summary>
    ''' Walks up through ParentADP recursively and returns the nearest ancestor with the given
    ''' manager type, never Me itself, or Nothing once the root is passed.
    ''' </summary>
    Public Function FindParentByManagerType(ByVal ManagerType As ADPManagerTypes) As AAdvacnedDrawingParametric
        If ParentADP IsNot Nothing Then
            If ParentADP.ADPManagerType = ManagerType Then
                Return ParentADP
            Else
                Return ParentADP.FindParentByManagerType(ManagerType)
            End If
        Else
            Return Nothing
        End If
    End Function

#End Region

#End Region

#Region "Methods"
    ''' <summary>
    ''' Added children are processed before removed ones.
    ''' </summary>
    Public Sub HandleChildADPs()
        HandleAddedChildADPs()
        HandleRemovedChildADPs()
    End Sub
    Public Sub HandleAddedChildADPs()
        ' Each pending child is raised through OnSubParametricAdded and then processes its own
        ' pending children, so the subtree is handled recursively. The loop enumerates a ToArray
        ' snapshot, so changes to the pending list during handling do not break enumeration.
        If Me.TrackUnhandledAddedChildADPs = True Then
            For Each NewADP In UnhandledAddedChildADPs.ToArray
                OnSubParametricAdded(Me, NewADP)
                NewADP.HandleAddedChildADPs()
            Next
        End If
    End Sub

    Public Sub HandleRemovedChildADPs()
        ' Mirrors the added case: each pending removed child is raised through
        ' OnSubParametricRemoved and then handles its own removals, again over a ToArray snapshot.
        If Me.TrackUnhandledRemovedChildADPs = True Then
            For Each child In UnhandledRemovedChildADPs.ToArray
                OnSubParametricRemoved(child)
                child.HandleRemovedChildADPs()
            Next
        End If
    End Sub

    Public Sub FilterAssignedDimensions()
        ' Picks the dimension list of whichever window, windowset or window group is assigned;
        ' other assigned types leave dimensions untouched.
        Select Case AssignedType
            Case ADPAssignedItemTypes.Window
                FilterAssignedDimensions(AssignedWindow.Dimensions)
            Case ADPAssignedItemTypes.Windowset
                FilterAssignedDimensions(AssignedWindowset.Dimensions)
            Case ADPAssignedItemTypes.WindowGroup
                FilterAssignedDimensions(AssignedWindowGroup.Dimensions)
        End Select
    End Sub

    Protected Overridable Sub FilterAssignedDimensions(ByVal SourceDimensions As DimensionList)
        ' Each dimension is filtered on its own first, then the standard filter runs once over the
        ' whole list.
        For Each tempDimension As Dimension In SourceDimensions
            FilterAssignedDimension(tempDimension)
        Next

        FilterStandardDimensions(SourceDimensions)
    End Sub

#End Region
End Class
