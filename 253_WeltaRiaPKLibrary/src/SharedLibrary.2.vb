' Shared helpers for window drawing, dimension lookup and pricing measurements. The angle methods
' read the bay/bow deflection from the windowset's dimensions and scale it by the product
' configuration. The gap methods size dimension lines from the windows' bounding box. The area
' methods either assemble an area from basic shape formulas, using the window or glass shape, or
' hand the work to WeltaRia.VSALibrary, which applies the rounding arguments. Every member is
' Shared and no state is kept between calls.
Imports WeltaRia.WindowClassLibrary
Imports ZALDETIA.CommonLibrary.Utilities
Imports ZALDETIA.CommonLibrary.PricingIndexCache
Imports WeltaRia.DataAccessInterface.Configuration

Imports WeltaRia.Interface
Imports ZALDETIA.CommonLibrary.Actuate


Partial Public Class SharedLibrary
    Inherits WeltaRia.VSAPKLibrary

#Region "Public Methods"

    ''' <summary>
    ''' Keeps only the AWindow entries of the source's sub-units whose SubUnitType equals suType.
    ''' outList is assigned on every call, as an empty list when nothing matches, so a caller may
    ''' use it even when False comes back. A Nothing source throws.
    ''' </summary>
    Public Shared Function TryGetSubUnits(ByVal source As AWindow, ByVal suType As SubUnitTypes, ByRef outList As IList(Of AWindow)) As Boolean

        ' OfType drops entries that are not AWindow before the type filter runs, so other sub-unit
        ' kinds never reach the lambda.
        outList = source.SubUnits.GetAllSubUnits.OfType(Of AWindow).Where(Function(su As AWindow)
                                                                              Return su.SubUnitType = suType
                                                                          End Function).ToList()

        ' ToList always returns a list, so in practice the count alone decides the result.
        If (Not outList Is Nothing AndAlso outList.Count > 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gets the angle used to determine how long the bay/bow should be based on the current angle of deflection.
    ''' </summary>
    Public Shared Function GetBayBowEdgeAngle(ByVal windowset As AWindowset, ByRef ConvertToRadian As Boolean) As Single

        ' Starts at -1, so a configuration not named below (for example Angle or Corner) returns
        ' -1 rather than a computed angle.
        Dim angle As Single = -1
        ' The deflection is already in radians when ConvertToRadian is True, so the scaled edge
        ' angle comes back in the same unit.
        Dim deflectionAngle As Single = SharedLibrary.GetAngleofDeflection(windowset, ConvertToRadian)

        Select Case windowset.ProductConfiguration

            Case ProductConfigurations.BayUnequalWideUnequalHigh, ProductConfigurations.BayUnequalWide

                ' Unequal bays spread the deflection over the inner joints and halve it for one
                ' edge. For example, a deflection of 10 with NumberWide 5 gives 10 * 4 / 2 = 20;
                ' with NumberWide 1 the angle is 0.
                angle = deflectionAngle * (windowset.NumberWide - 1) / 2

            Case ProductConfigurations.BayEqualWide

                ' For an equal-wide bay the edge angle is the deflection itself, whatever
                ' NumberWide is.
                angle = deflectionAngle

        End Select

        Return angle

    End Function

    ''' <summary>
    ''' Convenience form that always returns degrees.
    ''' </summary>
    Public Shared Function GetBayBowEdgeAngle(ByRef windowset As AWindowset) As Single
        Return GetBayBowEdgeAngle(windowset, False)
    End Function

    'This method returns angular value
    Public Shared Function GetAngleofDeflection(ByVal windowset As AWindowset, ByVal ConvertToRadian As Boolean) As Single
        ' Takes the "Angle Of Deflection" dimension: a multi-choice question uses the selected
        ' answer's FloatValue, a fill-in question uses Value, and any other question type leaves
        ' 0. Only a positive angle is returned. Zero, a negative value or a missing windowset
        ' gives 0.
        Dim dimension As Dimension
        Dim fAngleOfDeflection As Single
        Dim dimreturnvalue As Single
        If Not IsNothing(windowset) Then
            dimension = windowset.Dimensions("Angle Of Deflection")
            If Not IsNothing(dimension) Then
                Select Case dimension.QuestionType
                    Case QuestionTypes.MultiChoiceText
                        If dimension.CurrentAnswer IsNot Nothing Then
                            fAngleOfDeflection = dimension.CurrentAnswer.FloatValue
                        End If
                    Case QuestionTypes.FillInTheBlank
                        fAngleOfDeflection = dimension.Value
                    Case Else
                End Select
            End If
        End If

        ' The custom dimension is consulted only when the first value is negative; an unanswered
        ' or missing standard dimension leaves 0, which does not trigger this fallback. Because a
        ' Nothing windowset also leaves 0, Dimensions is never read on Nothing here.
        If fAngleOfDeflection < 0 Then
            dimension = windowset.Dimensions("Custom Angle Of Deflection")
            If IsNothing(dimension) = False Then ' Fill in the blank
                fAngleOfDeflection = dimension.Value
            End If
        End If

        ' A value that is still zero or negative falls through and the method returns 0.
        If fAngleOfDeflection > 0 Then
            dimreturnvalue = fAngleOfDeflection
            If ConvertToRadian Then
                ' Degrees to radians; for example, 30 becomes 30 * pi / 180, about 0.5236.
                dimreturnvalue = fAngleOfDeflection * (Math.PI / 180)
            End If
        End If
        Return dimreturnvalue
    End Function

    ''' <summary>
    ''' Gets the name of the Paradigm Plus Angle Dimension based on the windowset's product configuration.
    ''' </summary>
    ''' <param name="windowset">Instance of AWindowset type.</param>
    ''' <returns>The name of the dimension; otherwise, an empty string.</returns>
    Public Shared Function GetAngleName(ByVal windowset As AWindowset) As String

        ' Maps the configuration to the standard angle dimension name. BayEqualWide and every
        ' other configuration not listed get an empty string, so callers must treat empty as "no
        ' angle dimension".
        Select Case windowset.ProductConfiguration

            Case ProductConfigurations.Angle, ProductConfigurations.BayUnequalWide, ProductConfigurations.BayUnequalWideUnequalHigh

                Return "Angle Of Deflection"

            Case ProductConfigurations.Corner

                Return "Corner Angle"

            Case Else

                Return String.Empty

        End Select

    End Function

    ''' <summary>
    ''' Gets the name of the Custom (Fill in the blank) Paradigm Plus Angle Dimension based on the windowset's product configuration.
    ''' </summary>
    ''' <param name="windowset">Instance of AWindowset type.</param>
    ''' <returns>The name of the dimension; otherwise, an empty string.</returns>
    Public Shared Function GetCustomAngleName(ByVal windowset As AWindowset) As String

        ' Mirrors GetAngleName case for case and returns the fill-in counterpart, so the two
        ' lookups always agree on which configurations have an angle.
        Select Case windowset.ProductConfiguration

            Case ProductConfigurations.Angle, ProductConfigurations.BayUnequalWide, ProductConfigurations.BayUnequalWideUnequalHigh

                Return "Custom Angle Of Deflection"

            Case ProductConfigurations.Corner

                Return "Custom Corner Angle"

            Case Else

                Return String.Empty

        End Select

    End Function

    ''' <summary>
    ''' Degree form of GetAngleofDeflection, equivalent to passing False.
    ''' </summary>
    Public Shared Function GetAngleofDeflection(ByVal windowset As AWindowset) As Single
        Return GetAngleofDeflection(windowset, False)
    End Function


    ''' <summary>The dimension line gap of the windows' overall box (the drawing logic's form of the call).</summary>
    Public Shared Function GetDimensionLineGapValue(ByVal Windows As WindowList) As Single
        ' The two throwaway points receive the bounding corners, which are then discarded.
        Return GetDimensionLineGapValue(Windows, New PointF, New PointF)
    End Function

    ''' <summary>The dimension line gap of the windows' overall box, handing back its lowest and highest corners.</summary>
    Public Shared Function GetDimensionLineGapValue(ByVal Windows As WindowList, ByRef UpperLeft As PointF, ByRef LowerRight As PointF) As Single
        ' The first window seeds the box and later windows only widen it. An empty list leaves all
        ' four at 0, giving a gap of 0 and both corners at the origin. Example: windows at (0,0)
        ' size 100x50 and at (100,0) size 80x60 give a box from 0 to 180 and 0 to 60. Width 180 is
        ' the larger side and below 300, so the gap is 180 / 16 = 11.25.
        Dim fStartX As Single = 0, fStartY As Single = 0, fEndX As Single = 0, fEndY As Single = 0
        For i As Integer = 0 To Windows.Count - 1
            Dim oWindow As AWindow = Windows(i)
            fStartX = If(i = 0, oWindow.StartX, Math.Min(fStartX, oWindow.StartX))
            fStartY = If(i = 0, oWindow.StartY, Math.Min(fStartY, oWindow.StartY))
            fEndX = If(i = 0, oWindow.StartX + oWindow.Width, Math.Max(fEndX, oWindow.StartX + oWindow.Width))
            fEndY = If(i = 0, oWindow.StartY + oWindow.Height, Math.Max(fEndY, oWindow.StartY + oWindow.Height))
        Next
        ' The four-value overload takes its arguments ByRef and may raise fEndX or fEndY to the
        ' start values, so the corners are built after that call and reflect any clamping.
        Dim gapValue As Single = GetDimensionLineGapValue(fStartX, fStartY, fEndX, fEndY)
        UpperLeft = New PointF(fStartX, fStartY)
        LowerRight = New PointF(fEndX, fEndY)
        Return gapValue
    End Function

    ''' <summary>
    ''' Bases the gap on the larger side of the box, or on the width when the two sides are equal.
    ''' Below 300 it divides by 16; at 300 or more it divides by 32. The gap therefore drops at the
    ''' threshold: 299 gives about 18.69 while 300 gives 9.375. The end arguments are ByRef, so the
    ''' caller's variables are changed by the clamping.
    ''' </summary>
    Public Shared Function GetDimensionLineGapValue(ByRef fOAStartX As Single, ByRef fOAStartY As Single, ByRef fOAEndX As Single, ByRef fOAEndY As Single) As Single
        Dim gapValue As Single = 0
        Dim fOAWidth As Single
        Dim fOAHeight As Single

        ' Clamping an inverted extent to the start makes the width or height 0 instead of
        ' negative, so the gap is never negative.
        If fOAEndX < fOAStartX Then
            fOAEndX = fOAStartX
        End If

        If fOAEndY < fOAStartY Then
            fOAEndY = fOAStartY
        End If

        fOAWidth = fOAEndX - fOAStartX
        fOAHeight = fOAEndY - fOAStartY

        If fOAHeight > fOAWidth Then
            If fOAHeight < 300 Then
                gapValue = fOAHeight / 16
            Else
                gapValue = fOAHeight / 32
            End If
        Else
            If fOAWidth < 300 Then
                gapValue = fOAWidth / 16
            Else
                gapValue = fOAWidth / 32
            End If
        End If

        Return gapValue

    End Function

    ''' <summary>
    ''' Linear scan returning the first LayerContainer whose sLayerName equals the requested name.
    ''' Entries of other types are skipped. A Nothing list or no match returns Nothing.
    ''' </summary>
    Public Shared Function GetLayerByName(ByRef oLayers As ArrayList, ByRef sLayerName As String) As DorroTo.RenderControl.Primes.LayerContainer

        If oLayers IsNot Nothing Then
            For i As Integer = 0 To oLayers.Count - 1
                Dim oLayer As DorroTo.RenderControl.Primes.LayerContainer = TryCast(oLayers(i),
                                                                                         DorroTo.RenderControl.Primes.LayerContainer)
                If oLayer IsNot Nothing Then
                    If oLayer.sLayerName = sLayerName Then
                        Return oLayer
                    End If
                End If
            Next
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Widens the caller's running bounding box with one window's EndX and EndY, whereas
    ''' GetDimensionLineGapValue uses StartX + Width and StartY + Height. The caller must seed the
    ''' four values before the first call; seeding with zeros keeps the origin inside the box.
    ''' </summary>
    Public Shared Sub GetGreatestWindowLimits(ByVal oWindow As AWindow, ByRef fOAStartX As Single, ByRef fOAStartY As Single, ByRef fOAEndX As Single, ByRef fOAEndY As Single)

        If oWindow.StartX < fOAStartX Then
            fOAStartX = oWindow.StartX
        End If

        If oWindow.EndX > fOAEndX Then
            fOAEndX = oWindow.EndX
        End If

        If oWindow.StartY < fOAStartY Then
            fOAStartY = oWindow.StartY
        End If

        If oWindow.EndY > fOAEndY Then
            fOAEndY = oWindow.EndY
        End If

    End Sub

#Region "Data Aggregations"

#Region "Area Calculations"

    ''' <summary>
    ''' A Nothing unit returns 0 for every dimension set, including Glass. Geometric formulas are
    ''' used only for the Frame and Glass sets when UseGeometricCalcs is True; every other case goes
    ''' to VSALibrary standard logic with the unit's ParentCommon.
    ''' </summary>
    Public Shared Function CalculateArea(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets,
                                         ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                         ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single,
                                         Optional ByVal UseGeometricCalcs As Boolean = False) As Single
        Dim fReturnValue As Single = 0

        If unit IsNot Nothing Then

            ' The geometric methods apply the rounding arguments only when they fall back to
            ' VSALibrary for a shape they do not handle; their own formula results are returned
            ' unrounded.
            If UseGeometricCalcs Then
                Select Case dimset
                    Case DimensionSets.Frame
                        fReturnValue = CalculateAreaGeometricFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
                    Case DimensionSets.Glass
                        ' The glass path ignores the unit except for the Nothing check above and
                        ' reads everything from the glass argument.
                        fReturnValue = CalculateAreaGeometricGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
                    Case Else
                        fReturnValue = WeltaRia.VSALibrary.CalculateAreaStandardLogic(unit.ParentCommon, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
                End Select
            Else
                fReturnValue = WeltaRia.VSALibrary.CalculateAreaStandardLogic(unit.ParentCommon, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
            End If
        End If

        Return fReturnValue
    End Function

    ''' <summary>
    ''' Calculates area using SDK glass logic
    ''' </summary>
    Public Shared Function CalculateAreaGlass(ByVal glass As Glass, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                              ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return WeltaRia.VSALibrary.CalculateAreaGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    ''' <summary>
    ''' Calculates area using SDK frame logic
    ''' </summary>
    Public Shared Function CalculateAreaFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                              ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return WeltaRia.VSALibrary.CalculateAreaFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    ''' <summary>
    ''' Calculates area using SDK window group logic
    ''' </summary>
    Public Shared Function CalculateAreaWindowGroup(ByVal m_common As MIREVELCommon, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                    ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        ' Width and height start at 0 and are passed to GetWindowGroupDimensions. The general area
        ' call then receives whatever values that call leaves in them, together with the rounding
        ' settings.
        Dim fWidth As Single = 0
        Dim fHeight As Single = 0

        'Get window group dimensions
        GetWindowGroupDimensions(m_common, fWidth, fHeight)

        Return WeltaRia.VSALibrary.CalculateAreaGeneral(fWidth, fHeight, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    ''' <summary>
    ''' Calculates area using SDK sash logic
    ''' </summary>
    Public Shared Function CalculateAreaSash(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                             ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return WeltaRia.VSALibrary.CalculateAreaSash(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    ''' <summary>
    ''' Calculates area using geometry formula for a glass
    ''' </summary>
    Public Shared Function CalculateAreaGeometricGlass(ByVal glass As Glass, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                       ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        ' Builds the glass area from its segments: lengths are picked by segment index and the
        ' radius comes from the first arc. Shapes that require an exact segment count return 0
        ' when the count differs. Shapes not listed fall back to SDK glass logic, which applies
        ' the rounding arguments.
        Dim fReturnValue As Single = 0
        Dim fLengthA As Single = 0
        Dim fLengthB As Single = 0
        Dim fBaseLeg As Single = 0
        Dim fBave As Single = 0
        Dim fBaseLength As Single = 0
        Dim fAve As Single = 0
        Dim fRadiusAVE As Single = 0
        Dim fHypotenuse As Single = 0
        Dim fSideLength As Single = 0

        ' Only the first arc segment is used. With no arc the radius stays 0, which makes the
        ' eyebrow formula divide by zero.
        For Each isegment As ISegment In glass.GlassSegments
            If isegment.SegmentType = SegmentTypes.Arc Then
                Dim isegmentA As WeltaRia.RadiusSegment = CType(isegment, RadiusSegment)
                fRadiusAVE = isegmentA.Radius
                Exit For
            End If
        Next

        Select Case glass.GlassShape
            Case WindowTypes.EyebrowFixed, WindowTypes.PanelEyebrow

                fReturnValue = CalculateGeometricAreaEyebrow(glass.Width, glass.Height, fRadiusAVE)

            Case WindowTypes.EyebrowAwning, WindowTypes.PanelEyebrowAwning

                ' The piece is a right triangle plus a circular segment on its hypotenuse. The
                ' sagitta is R - sqrt(R^2 - (c/2)^2), where c is the chord. Example: width 30 and
                ' height 40 give a hypotenuse of 50; with R = 50 the sagitta is 50 - 43.30 = 6.70.
                ' A radius smaller than half the chord makes Sqrt return NaN, and the NaN carries
                ' into the area.
                fHypotenuse = System.Math.Sqrt((glass.Width ^ 2) + (glass.Height ^ 2))
                fAve = fRadiusAVE - (System.Math.Abs(System.Math.Sqrt((fRadiusAVE ^ 2) - ((fHypotenuse / 2) ^ 2))))

                fReturnValue = CalculateGeometricAreaRightTriangle(glass.Width, glass.Height)
                fReturnValue = fReturnValue + CalculateGeometricAreaEyebrow(fHypotenuse, fAve, fRadiusAVE)


            Case WindowTypes.EyebrowCasement, WindowTypes.PanelEyebrowCasement

                ' The shorter of the two side segments is the straight leg and the remaining
                ' height is the rise of the sloped top. Without exactly 4 segments both stay 0,
                ' leaving only a segment on a chord equal to the width.
                If glass.GlassSegments.Count = 4 Then
                    If glass.GlassSegments(0).Length < glass.GlassSegments(2).Length Then
                        fLengthA = glass.GlassSegments(0).Length
                    Else
                        fLengthA = glass.GlassSegments(2).Length
                    End If

                    fLengthB = glass.Height - fLengthA
                End If

                fHypotenuse = Math.Sqrt((glass.Width ^ 2) + (fLengthB ^ 2))

                fAve = fRadiusAVE - (System.Math.Abs(Math.Sqrt((fRadiusAVE ^ 2) - ((fHypotenuse / 2) ^ 2))))

                fReturnValue = CalculateGeometricAreaRectangle(glass.Width, fLengthA)
                fReturnValue = fReturnValue + CalculateGeometricAreaRightTriangle(glass.Width, fLengthB)
                fReturnValue = fReturnValue + CalculateGeometricAreaEyebrow(fHypotenuse, fAve, fRadiusAVE)

            ' Width is treated as the diameter; a width of 20 gives pi * 100, about 314.16.
            Case WindowTypes.Circle

                fReturnValue = CalculateGeometricAreaFullCircle(glass.Width)

            Case WindowTypes.Oval

                fReturnValue = CalculateGeometricAreaFullOval(glass.Width, glass.Height)

            Case WindowTypes.FixedRectangle

                fReturnValue = CalculateGeometricAreaRectangle(glass.Width, glass.Height)

            Case WindowTypes.FixedTrapezoid

                ' A rectangle up to the side height, plus a symmetric peak made of two right
                ' triangles, each half the width. Example: width 40, height 30 and segment 0 of 20
                ' give 800 + 2 * (20 * 10 / 2) = 1000.
                If glass.GlassSegments.Count > 0 Then
                    fLengthA = glass.GlassSegments(0).Length
                    fLengthB = glass.Height - fLengthA

                    fReturnValue = CalculateGeometricAreaRectangle(glass.Width, fLengthA)
                    fReturnValue = fReturnValue + (CalculateGeometricAreaRightTriangle(glass.Width / 2, fLengthB) * 2)
                End If

            Case WindowTypes.Hexagon

                If glass.GlassSegments.Count > 0 Then
                    fBaseLength = glass.GlassSegments(0).Length
                End If

                ' With no segments the side length stays 0 and the area is 0.
                fReturnValue = CalculateGeometricAreaHexagon(fBaseLength)

            Case WindowTypes.Diamond

                ' Cuts four isosceles right corners from the width-by-height rectangle. The cut
                ' matches a regular octagon whose side is sqrt2 * d / (2 + sqrt2), where d is the
                ' shorter dimension. Example: 100 by 100 gives a side of 41.42 and corner legs of
                ' 29.29; the four corners total about 1715.7, leaving about 8284.3.
                If glass.Width > glass.Height Then
                    fBaseLength = Math.Sqrt(2) * glass.Height / (2 + Math.Sqrt(2))
                    fBave = (glass.Height - fBaseLength) / 2
                Else
                    fBaseLength = Math.Sqrt(2) * glass.Width / (2 + Math.Sqrt(2))
                    fBave = (glass.Width - fBaseLength) / 2
                End If

                fReturnValue = CalculateGeometricAreaRectangle(glass.Width, glass.Height)
                fReturnValue = fReturnValue - (CalculateGeometricAreaRightTriangle(fBave, fBave) * 4)

            Case WindowTypes.RightTriangle

                fReturnValue = CalculateGeometricAreaRightTriangle(glass.Width, glass.Height)

            ' The base comes from segment 1 and needs at least two segments; otherwise the area is
            ' 0.
            Case WindowTypes.Parallelogram

                If glass.GlassSegments.Count > 1 Then
                    fBaseLeg = glass.GlassSegments(1).Length
                End If

                fReturnValue = CalculateGeometricAreaParallelogram(fBaseLeg, glass.Height)

            ' Segment 0 length times the overall width; with no segments the area is 0.
            Case WindowTypes.PitchedParallelogram

                If glass.GlassSegments.Count > 0 Then
                    fBaseLength = glass.GlassSegments(0).Length
                End If

                fReturnValue = CalculateGeometricAreaPitchedParallelogram(fBaseLength, glass.Width)

            ' The heart shape uses the diamond formula, half of width times height.
            Case WindowTypes.HeartShape

                fReturnValue = CalculateGeometricAreaDiamond(glass.Width, glass.Height)

            ' Requires exactly 4 segments: a rectangle up to segment 0, topped by a circular
            ' segment whose chord is the width and whose height is the rest of the glass height.
            Case WindowTypes.PanelTrapezoid, WindowTypes.AwningTrapezoid

                If glass.GlassSegments.Count = 4 Then
                    fLengthA = glass.GlassSegments(0).Length
                    fLengthB = glass.Height - fLengthA

                    fReturnValue = CalculateGeometricAreaRectangle(glass.Width, fLengthA)
                    fReturnValue = fReturnValue + CalculateGeometricAreaEyebrow(glass.Width, fLengthB, fRadiusAVE)
                End If

            ' Two right triangles, each half the width, which equals width * height / 2.
            Case WindowTypes.EqualTopTriangle

                fReturnValue = CalculateGeometricAreaRightTriangle(glass.Width / 2, glass.Height) * 2

            ' The shorter side sets the rectangle and the difference between the sides sets the
            ' triangle rise. Example: sides 30 and 50 with width 40 give 1200 + 40 * 20 / 2 =
            ' 1600.
            Case WindowTypes.UnequalTopTriangle

                If glass.GlassSegments.Count = 4 Then
                    If glass.GlassSegments(0).Length < glass.GlassSegments(2).Length Then
                        fLengthA = glass.GlassSegments(0).Length
                        fLengthB = glass.GlassSegments(2).Length - fLengthA
                    Else
                        fLengthA = glass.GlassSegments(2).Length
                        fLengthB = glass.GlassSegments(0).Length - fLengthA
                    End If

                    fReturnValue = CalculateGeometricAreaRectangle(glass.Width, fLengthA)
                    fReturnValue = fReturnValue + CalculateGeometricAreaRightTriangle(glass.Width, fLengthB)
                End If

            ' Requires exactly 5 segments. The facing selects which segments hold the leg height
            ' and the flat top. A facing other than Up or Down leaves both at 0, so only a
            ' width-by-height right triangle remains.
            Case WindowTypes.GothicArch

                If glass.GlassSegments.Count = 5 Then
                    Select Case glass.GlassFacing
                        Case FacingTypes.Down
                            fLengthA = glass.GlassSegments(0).Length
                            fSideLength = glass.GlassSegments(2).Length
                        Case FacingTypes.Up
                            fLengthA = glass.GlassSegments(3).Length
                            fSideLength = glass.GlassSegments(1).Length
                    End Select

                    fBaseLeg = glass.Width - fSideLength
                    fLengthB = glass.Height - fLengthA

                    fReturnValue = CalculateGeometricAreaRectangle(glass.Width, fLengthA)
                    fReturnValue = fReturnValue + CalculateGeometricAreaRectangle(fSideLength, fLengthB)
                    fReturnValue = fReturnValue + CalculateGeometricAreaRightTriangle(fBaseLeg, fLengthB)
                End If

            ' Requires exactly 6 segments. The flat top is centered with equal slopes on each
            ' side. Example: width 60, height 50, leg 20 and top 20 give 1200 + 600 + 2 * (20 * 30
            ' / 2) = 2400.
            Case WindowTypes.Parabola

                If glass.GlassSegments.Count = 6 Then
                    fLengthA = glass.GlassSegments(0).Length
                    fSideLength = glass.GlassSegments(2).Length
                    fBaseLeg = (glass.Width - fSideLength) / 2
                    fLengthB = glass.Height - fLengthA

                    fReturnValue = CalculateGeometricAreaRectangle(glass.Width, fLengthA)
                    fReturnValue = fReturnValue + CalculateGeometricAreaRectangle(fSideLength, fLengthB)
                    fReturnValue = fReturnValue + (CalculateGeometricAreaRightTriangle(fBaseLeg, fLengthB) * 2)
                End If

            ' A full-height rectangle as wide as segment 1, plus two full-height right triangles
            ' splitting the remaining width.
            Case WindowTypes.PentagonBay
                If glass.GlassSegments.Count = 4 Then
                    fSideLength = glass.GlassSegments(1).Length
                    fReturnValue = CalculateGeometricAreaRectangle(fSideLength, glass.Height)
                    fReturnValue = fReturnValue + (CalculateGeometricAreaRightTriangle((glass.Width - fSideLength) / 2, glass.Height) * 2)
                End If
            Case Else
                ' The SDK fallback is the only route in this method that applies the rounding
                ' arguments.
                fReturnValue = CalculateAreaGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
        End Select

        Return fReturnValue
    End Function

    ''' <summary>
    ''' Calculates area using geometry formula for a frame
    ''' </summary>
    Public Shared Function CalculateAreaGeometricFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                       ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        ' Same shape breakdown as the glass version, but lengths come from the unit's dimensions
        ' by measurement type and default to 0 when missing. No segment-count guard applies, so a
        ' missing dimension yields a partial area rather than 0.
        Dim fReturnValue As Single = 0
        Dim fLengthA As Single = 0
        Dim fLengthB As Single = 0
        Dim fBaseLeg As Single = 0
        Dim fBave As Single = 0
        Dim fBaseLength As Single = 0
        Dim fAve As Single = 0
        Dim fRadiusAVE As Single = 0
        Dim fHypotenuse As Single = 0
        Dim fSideLength As Single = 0

        If unit.Dimensions.FindByType(MeasurementTypes.LengthA) IsNot Nothing Then
            fLengthA = unit.Dimensions.FindByType(MeasurementTypes.LengthA).Value
        End If

        If unit.Dimensions.FindByType(MeasurementTypes.SideLength) IsNot Nothing Then
            fSideLength = unit.Dimensions.FindByType(MeasurementTypes.SideLength).Value
        End If

        If unit.Dimensions.FindByType(MeasurementTypes.RadiusAVE) IsNot Nothing Then
            fRadiusAVE = unit.Dimensions.FindByType(MeasurementTypes.RadiusAVE).Value
        End If

        Select Case unit.WindowType
            Case WindowTypes.EyebrowFixed, WindowTypes.PanelEyebrow

                fReturnValue = CalculateGeometricAreaEyebrow(unit.Width, unit.Height, fRadiusAVE)

            Case WindowTypes.EyebrowAwning, WindowTypes.PanelEyebrowAwning

                fHypotenuse = System.Math.Sqrt((unit.Width ^ 2) + (unit.Height ^ 2))
                fAve = fRadiusAVE - (System.Math.Abs(System.Math.Sqrt((fRadiusAVE ^ 2) - ((fHypotenuse / 2) ^ 2))))

                fReturnValue = CalculateGeometricAreaRightTriangle(unit.Width, unit.Height)
                fReturnValue = fReturnValue + CalculateGeometricAreaEyebrow(fHypotenuse, fAve, fRadiusAVE)


            Case WindowTypes.EyebrowCasement, WindowTypes.PanelEyebrowCasement

                ' LengthA is the straight leg from the dimension; the rest of the height forms the
                ' sloped triangle and its arched hypotenuse.
                fLengthB = unit.Height - fLengthA
                fHypotenuse = System.Math.Sqrt((unit.Width ^ 2) + (fLengthB ^ 2))
                fAve = fRadiusAVE - (System.Math.Abs(System.Math.Sqrt((fRadiusAVE ^ 2) - ((fHypotenuse / 2) ^ 2))))

                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, fLengthA)
                fReturnValue = fReturnValue + CalculateGeometricAreaRightTriangle(unit.Width, fLengthB)
                fReturnValue = fReturnValue + CalculateGeometricAreaEyebrow(fHypotenuse, fAve, fRadiusAVE)

            Case WindowTypes.Circle

                fReturnValue = CalculateGeometricAreaFullCircle(unit.Width)

            Case WindowTypes.Oval

                fReturnValue = CalculateGeometricAreaFullOval(unit.Width, unit.Height)

            Case WindowTypes.FixedRectangle

                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, unit.Height)

            Case WindowTypes.FixedTrapezoid

                ' Unlike the glass version, this runs even when LengthA is missing: with LengthA =
                ' 0 the rectangle part vanishes and the peak spans the full height.
                fLengthB = unit.Height - fLengthA

                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, fLengthA)
                fReturnValue = fReturnValue + (CalculateGeometricAreaRightTriangle(unit.Width / 2, fLengthB) * 2)

            Case WindowTypes.Hexagon

                ' A regular hexagon measured flat to flat has height s * sqrt3, so the side is
                ' height / sqrt3. A height of 17.32 gives a side of 10 and an area of about 259.8.
                fSideLength = unit.Height / Math.Sqrt(3)
                fReturnValue = CalculateGeometricAreaHexagon(fSideLength)

            Case WindowTypes.Diamond

                If unit.Width > unit.Height Then
                    fBaseLength = Math.Sqrt(2) * unit.Height / (2 + Math.Sqrt(2))
                    fBave = (unit.Height - fBaseLength) / 2
                Else
                    fBaseLength = Math.Sqrt(2) * unit.Width / (2 + Math.Sqrt(2))
                    fBave = (unit.Width - fBaseLength) / 2
                End If

                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, unit.Height)
                fReturnValue = fReturnValue - (CalculateGeometricAreaRightTriangle(fBave, fBave) * 4)

            Case WindowTypes.RightTriangle

                fReturnValue = CalculateGeometricAreaRightTriangle(unit.Width, unit.Height)

            Case WindowTypes.Parallelogram

                ' The base is the width less the BaseLeg dimension; without that dimension the
                ' base stays 0 and so does the area.
                If unit.Dimensions.FindByType(MeasurementTypes.BaseLeg) IsNot Nothing Then
                    fBaseLeg = unit.Width - unit.Dimensions.FindByType(MeasurementTypes.BaseLeg).Value
                End If

                fReturnValue = CalculateGeometricAreaParallelogram(fBaseLeg, unit.Height)

            Case WindowTypes.PitchedParallelogram

                ' The Ave dimension supplies the side length multiplied by the width.
                If unit.Dimensions.FindByType(MeasurementTypes.Ave) IsNot Nothing Then
                    fBaseLength = unit.Dimensions.FindByType(MeasurementTypes.Ave).Value
                End If

                fReturnValue = CalculateGeometricAreaPitchedParallelogram(fBaseLength, unit.Width)

            Case WindowTypes.HeartShape

                fReturnValue = CalculateGeometricAreaDiamond(unit.Width, unit.Height)

            Case WindowTypes.PanelTrapezoid, WindowTypes.AwningTrapezoid

                ' Rectangle up to LengthA plus a circular segment on the full width, using the
                ' RadiusAVE dimension.
                fLengthB = unit.Height - fLengthA
                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, fLengthA)
                fReturnValue = fReturnValue + CalculateGeometricAreaEyebrow(unit.Width, fLengthB, fRadiusAVE)

            Case WindowTypes.EqualTopTriangle

                fReturnValue = CalculateGeometricAreaRightTriangle(unit.Width / 2, unit.Height) * 2

            Case WindowTypes.UnequalTopTriangle

                ' Unlike the glass version, the shorter side comes directly from the LengthA
                ' dimension and the rise is the rest of the height.
                fLengthB = unit.Height - fLengthA

                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, fLengthA)
                fReturnValue = fReturnValue + CalculateGeometricAreaRightTriangle(unit.Width, fLengthB)

            Case WindowTypes.GothicArch

                ' The facing is not consulted here; the SideLength and LengthA dimensions fix the
                ' layout directly.
                fBaseLeg = unit.Width - fSideLength
                fLengthB = unit.Height - fLengthA

                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, fLengthA)
                fReturnValue = fReturnValue + CalculateGeometricAreaRectangle(fSideLength, fLengthB)
                fReturnValue = fReturnValue + CalculateGeometricAreaRightTriangle(fBaseLeg, fLengthB)

            Case WindowTypes.Parabola

                fBaseLeg = (unit.Width - fSideLength) / 2
                fLengthB = unit.Height - fLengthA

                fReturnValue = CalculateGeometricAreaRectangle(unit.Width, fLengthA)
                fReturnValue = fReturnValue + CalculateGeometricAreaRectangle(fSideLength, fLengthB)
                fReturnValue = fReturnValue + (CalculateGeometricAreaRightTriangle(fBaseLeg, fLengthB) * 2)

            Case WindowTypes.PentagonBay
                ' The flat middle uses the SideLength dimension; without it the middle is 0 wide
                ' and the two triangles cover the full width.
                fReturnValue = CalculateGeometricAreaRectangle(fSideLength, unit.Height)
                fReturnValue = fReturnValue + (CalculateGeometricAreaRightTriangle((unit.Width - fSideLength) / 2, unit.Height) * 2)
            Case Else
                ' Shapes not listed fall back to SDK frame logic, which applies the rounding
                ' arguments.
                fReturnValue = CalculateAreaFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
        End Select

        Return fReturnValue
    End Function

    ''' <summary>
    ''' Circular segment area from radius r and segment height h: r^2 * acos((r - h) / r) - (r - h)
    ''' * sqrt(2rh - h^2). fWidth is not used. Example: r = 50 and h = 6.70 give 1309.0 - 1082.5,
    ''' about 226.5. A radius of 0 divides by zero, and h above 2r pushes acos out of range, both
    ''' giving NaN.
    ''' </summary>
    Public Shared Function CalculateGeometricAreaEyebrow(ByVal fWidth As Single, ByVal fHeight As Single, ByVal fRadius As Single) As Single
        Dim fReturnValue As Single

        fReturnValue = (fRadius ^ 2) * Math.Acos((fRadius - fHeight) / fRadius) - ((fRadius - fHeight) * System.Math.Sqrt((2 * fRadius * fHeight) - CSng(fHeight ^ 2)))

        Return fReturnValue
    End Function

    ''' <summary>
    ''' Width is the diameter; the area is pi times the radius squared.
    ''' </summary>
    Public Shared Function CalculateGeometricAreaFullCircle(ByVal fWidth As Single) As Single
        Dim fReturnValue As Single

        fReturnValue = Math.PI * (fWidth / 2) ^ 2

        Return fReturnValue
    End Function

    ''' <summary>
    ''' Ellipse area with semi-axes of half the width and half the height.
    ''' </summary>
    Public Shared Function CalculateGeometricAreaFullOval(ByVal fWidth As Single, ByVal fHeight As Single) As Single
        Dim fReturnValue As Single = 0

        fReturnValue = Math.PI * (fWidth / 2) * (fHeight / 2)

        Return fReturnValue
    End Function

    Public Shared Function CalculateGeometricAreaRectangle(ByVal fWidth As Single, ByVal fHeight As Single) As Single
        Dim fReturnValue As Single = 0

        fReturnValue = fWidth * fHeight

        Return fReturnValue
    End Function

    ''' <summary>
    ''' 6s^2 / (4 tan 30°), the same as (3 * sqrt3 / 2) * s^2. A side of 10 gives about 259.81.
    ''' </summary>
    Public Shared Function CalculateGeometricAreaHexagon(ByVal fSideLength As Single) As Single
        Dim fReturnValue As Single = 0

        fReturnValue = fSideLength ^ 2 * 6 / (4 * Math.Tan(Math.PI / 6))

        Return fReturnValue
    End Function

    Public Shared Function CalculateGeometricAreaRightTriangle(ByVal fWidth As Single, ByVal fHeight As Single) As Single
        Dim fReturnValue As Single = 0

        fReturnValue = fWidth * fHeight / 2

        Return fReturnValue
    End Function

    Public Shared Function CalculateGeometricAreaParallelogram(ByVal fBaseLength As Single, ByVal fHeight As Single) As Single
        Dim fReturnValue As Single = 0

        fReturnValue = fBaseLength * fHeight

        Return fReturnValue
    End Function

    ''' <summary>
    ''' The side length comes first and the width second; the area is their plain product.
    ''' </summary>
    Public Shared Function CalculateGeometricAreaPitchedParallelogram(ByVal fSideLength As Single, ByVal fWidth As Single) As Single
        Dim fReturnValue As Single = 0

        fReturnValue = fSideLength * fWidth

        Return fReturnValue
    End Function

    ''' <summary>
    ''' Half the product of the two diagonals.
    ''' </summary>
    Public Shared Function CalculateGeometricAreaDiamond(ByVal fWidth As Single, ByVal fHeight As Single) As Single
        Dim fReturnValue As Single = 0

        fReturnValue = fWidth * fHeight / 2

        Return fReturnValue
    End Function

#End Region

#Region "United Inch Calculations"

    ''' <summary>
    ''' Has no geometric path; a Nothing unit returns 0, and anything else goes to VSALibrary
    ''' standard logic with the unit's ParentCommon.
    ''' </summary>
    Public Shared Function CalculateUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets,
                                               ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                               ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim fReturnValue As Single = 0

        If unit IsNot Nothing Then

            fReturnValue = WeltaRia.VSALibrary.CalculateUnitedInchStandardLogic(unit.ParentCommon, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
        End If

        Return fReturnValue
    End Function

    Public Shared Function CalculateUnitedInchGlass(ByVal glass As Glass, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                    ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return WeltaRia.VSALibrary.CalculateUnitedInchGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Public Shared Function CalculateUnitedInchFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                    ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return WeltaRia.VSALibrary.CalculateUnitedInchFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Public Shared Function CalculateUnitedInchWindowGroup(ByVal m_common As MIREVELCommon, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                          ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        ' The group size comes back from GetWindowGroupDimensions, as in CalculateAreaWindowGroup,
        ' before the general united-inch call.
        Dim fWidth As Single = 0
        Dim fHeight As Single = 0

        'Get window group dimensions
        GetWindowGroupDimensions(m_common, fWidth, fHeight)

        Return WeltaRia.VSALibrary.CalculateUnitedInchGeneral(fWidth, fHeight, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function

    Public Shared Function CalculateUnitedInchSash(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                   ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return WeltaRia.VSALibrary.CalculateUnitedInchSash(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function

    ''' <summary>
    ''' Only the Frame set is supported. Every other set throws NotImplementedException, Glass even
    ''' when a unit is given. A Nothing unit under Frame returns 0.
    ''' </summary>
    Public Shared Function CalculateRadiusUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets,
                                                     ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single,
                                                     ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim fReturnValue As Single = 0

        Select Case dimset
            Case DimensionSets.Glass
                Throw New NotImplementedException("Glass radius united inch calculations are not yet supported.")
            Case DimensionSets.Frame
                If unit IsNot Nothing Then
                    'Walk up to the main unit
                    While unit.SubUnitType <> SubUnitTypes.NotSpecified
                        ' Climbs ParentWindow until a unit with no sub-unit type is reached.
                        ' Passing a sub-unit therefore yields the radius united inch of its main
                        ' unit's frame.
                        unit = unit.ParentWindow
                    End While

                    ' The frame calculation runs only on the top-level unit reached by the walk
                    ' above.
                    fReturnValue = CalculateRadiusUnitedInchFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
                End If
            Case DimensionSets.SubUnit
                Throw New NotImplementedException("Radius united inch calculations have not been implemented for subunit dimensions.")
            Case DimensionSets.WindowGroup
                Throw New NotImplementedException("Radius united inch calculations have not been implemented for the window group dimensions.")
            Case DimensionSets.RoughOpening
                Throw New NotImplementedException("Rough opening radius united inch calculations are not yet supported.")
            Case DimensionSets.Wrapping
                Throw New NotImplementedException("Wrapping radius united inch calculations are not yet supported.")
            Case Else
                Throw New NotImplementedException(dimset.ToString() & " united inch calculations are not yet supported.")
        End Select

        Return fReturnValue
    End Function

#End Region

#End Region

#End Region

End Class
