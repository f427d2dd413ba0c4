' Geometry helpers for a drawing library: a ray-casting point-in-polygon test, tolerance-based
' pickers for extreme corner points, nearest-vertex links between two shapes, and chains of
' tangent arcs laid along a line. GenerateUniformTraversingCurveList places alternating arc
' centres as if the reference line were horizontal, computes the end angles, passes the centres to
' GenerateTraversingCurveList, then rotates every resulting arc about the line start.
' GetSweepDistanceFromStart measures how far a point on an arc lies from the arc's start angle.
' The rest converts PointD to and from text, rotates points and line segment lists, builds
' rectangle outlines, and flattens drawing layers.
Imports WeltaRia.SharedFunctions
Imports System.Math
Imports DorroTo.RenderControl.Primes

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class DrawingHelpers
        Inherits VSACommon

#Region "Point Details"

#Region "Bounadary Points"

        ''' <summary>
        ''' Ray-casting test: counts how many polygon edges a horizontal ray from TestPoint towards
        ''' +X crosses; an odd count means inside. Example: square (0,0),(10,0),(10,10),(0,10) with
        ''' TestPoint (5,5) is crossed only by the edge x=10, giving a count of 1 and True.
        ''' </summary>
        Public Shared Function IsPointInPolygon(ByVal SourcePoints() As PointD, ByVal TestPoint As PointD) As Boolean
            Dim intersectCount As Integer = 0
            Dim xinters As Double = 0.0

            ' SourcePoints must hold at least one point, or indexing element 0 throws; the polygon
            ' is treated as closed without repeating the first point.
            Dim p1 As PointD = SourcePoints(0)

            ' Running i up to Length and taking i Mod Length makes the last pass use the edge from
            ' the final point back to point 0.
            For i As Integer = 1 To SourcePoints.Length
                Dim p2 As PointD = SourcePoints(i Mod SourcePoints.Length)
                ' The Y range is open below and closed above, so a vertex shared by two edges is
                ' counted for only one of them. Edges lying wholly left of the point are rejected
                ' here by their larger X.
                If TestPoint.Y > Math.Min(p1.Y, p2.Y) AndAlso TestPoint.Y <= Math.Max(p1.Y, p2.Y) AndAlso _
                  TestPoint.X <= Math.Max(p1.X, p2.X) Then
                    ' Horizontal edges are skipped; they would divide by zero below and cannot be
                    ' crossed by a horizontal ray.
                    If p1.Y <> p2.Y Then
                        ' X where the edge meets the horizontal line through TestPoint, found by
                        ' linear interpolation along the edge.
                        xinters = (TestPoint.Y - p1.Y) * (p2.X - p1.X) _
                            / (p2.Y - p1.Y) + p1.X
                        ' A vertical edge already passed the X test above, so it counts without
                        ' comparing against xinters.
                        If p1.X = p2.X Or TestPoint.X <= xinters Then
                            intersectCount += 1
                        End If
                    End If
                End If
                p1 = p2
            Next

            Return intersectCount Mod 2 <> 0
        End Function

        <Obsolete("Not Implemented")> _
        Public Shared Function GetAllPointDetails(ByVal SourceShapes() As AAdvacnedDrawingParametric) As ExtendedPointDetails()
            Dim ResultingList As New List(Of ExtendedPointDetails)
            For Each SourceShape In SourceShapes


            Next
            Return ResultingList.ToArray
        End Function

        ''' <summary>
        ''' Gets the bottom left point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetBottomLeftPoint(ByVal SourcePoints() As PointD) As PointD
            ' Seeded with Single.MaxValue on both axes so the first point always replaces it; an
            ' empty array returns that seed unchanged.
            Dim ResultingPoint As New PointD(Single.MaxValue, Single.MaxValue)
            For Each SourcePoint In SourcePoints
                ' Y values within 0.001 of the current best count as a tie and the smaller X wins;
                ' otherwise a strictly lower Y wins. Example: (3,0),(1,0.0005),(2,5) gives (3,0),
                ' then (1,0.0005) through the tie, and (2,5) is rejected, so the result is
                ' (1,0.0005). Ties are measured against the current best, so the input order can
                ' shift the outcome.
                If Math.Abs(SourcePoint.Y - ResultingPoint.Y) < 0.001 Then
                    If SourcePoint.X < ResultingPoint.X Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y < ResultingPoint.Y Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' Gets the bottom right point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetBottomRightPoint(ByVal SourcePoints() As PointD) As PointD
            ' Same scan as GetBottomLeftPoint, but the seed starts at the lowest X so that a
            ' larger X wins a Y tie.
            Dim ResultingPoint As New PointD(Single.MinValue, Single.MaxValue)
            For Each SourcePoint In SourcePoints
                If Math.Abs(SourcePoint.Y - ResultingPoint.Y) < 0.001 Then
                    If SourcePoint.X > ResultingPoint.X Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y < ResultingPoint.Y Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' Gets the top left point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetTopLeftPoint(ByVal SourcePoints() As PointD) As PointD
            ' Highest Y wins here, with a smaller X breaking ties within 0.001; the seed starts at
            ' the lowest Y.
            Dim ResultingPoint As New PointD(Single.MaxValue, Single.MinValue)
            For Each SourcePoint In SourcePoints
                If Math.Abs(SourcePoint.Y - ResultingPoint.Y) < 0.001 Then
                    If SourcePoint.X < ResultingPoint.X Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y > ResultingPoint.Y Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' Gets the top right point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetTopRightPoint(ByVal SourcePoints() As PointD) As PointD
            ' Highest Y wins, and ties within 0.001 go to the larger X.
            Dim ResultingPoint As New PointD(Single.MinValue, Single.MinValue)
            For Each SourcePoint In SourcePoints
                If Math.Abs(SourcePoint.Y - ResultingPoint.Y) < 0.001 Then
                    If SourcePoint.X > ResultingPoint.X Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.Y > ResultingPoint.Y Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' Gets the left top point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetLeftTopPoint(ByVal SourcePoints() As PointD) As PointD
            ' The Left and Right variants swap the roles of the axes: X decides first and Y breaks
            ' ties within 0.001.
            Dim ResultingPoint As New PointD(Single.MaxValue, Single.MinValue)
            For Each SourcePoint In SourcePoints
                If Math.Abs(SourcePoint.X - ResultingPoint.X) < 0.001 Then
                    If SourcePoint.Y > ResultingPoint.Y Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X < ResultingPoint.X Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' Gets the left bottom point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetLeftBottomPoint(ByVal SourcePoints() As PointD) As PointD
            ' Smallest X wins, and among X ties the smaller Y is kept.
            Dim ResultingPoint As New PointD(Single.MaxValue, Single.MaxValue)
            For Each SourcePoint In SourcePoints
                If Math.Abs(SourcePoint.X - ResultingPoint.X) < 0.001 Then
                    If SourcePoint.Y < ResultingPoint.Y Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X < ResultingPoint.X Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' Gets the right top point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetRightTopPoint(ByVal SourcePoints() As PointD) As PointD
            ' Largest X wins, and among X ties the larger Y is kept.
            Dim ResultingPoint As New PointD(Single.MinValue, Single.MinValue)
            For Each SourcePoint In SourcePoints
                If Math.Abs(SourcePoint.X - ResultingPoint.X) < 0.001 Then
                    If SourcePoint.Y > ResultingPoint.Y Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X > ResultingPoint.X Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' Gets the right bottom point from an array of points.
        ''' </summary>
        ''' <param name="SourcePoints">The source points.</param>
        ''' <returns></returns>
        Public Shared Function GetRightBottomPoint(ByVal SourcePoints() As PointD) As PointD
            ' Largest X wins, and among X ties the smaller Y is kept.
            Dim ResultingPoint As New PointD(Single.MinValue, Single.MaxValue)
            For Each SourcePoint In SourcePoints
                If Math.Abs(SourcePoint.X - ResultingPoint.X) < 0.001 Then
                    If SourcePoint.Y < ResultingPoint.Y Then
                        ResultingPoint = SourcePoint
                    End If
                ElseIf SourcePoint.X > ResultingPoint.X Then
                    ResultingPoint = SourcePoint
                End If
            Next
            Return ResultingPoint
        End Function

#End Region

#End Region

#Region "Point Manipulation Between Shapes"

        ''' <summary>
        ''' Gets the linking lines.
        ''' </summary>
        ''' <param name="ShapeA">The shape A.</param>
        ''' <param name="ShapeB">The shape B.</param>
        ''' <returns></returns>
        Public Shared Function GetLinkingLines(ByVal ShapeA As AAdvacnedDrawingParametric, ByVal ShapeB As AAdvacnedDrawingParametric) As LineComponent()
            ' Returns one line per vertex of ShapeA, linking it to the nearest vertex of ShapeB
            ' found by a brute-force pass over both vertex lists.
            Dim ResultingLinks As New List(Of LineComponent)
            For Each ShapeAVertex In ShapeA.GetAllVerticies
                ' Placeholder whose endpoints lie 20000 apart; a candidate must be shorter than
                ' the current BestLink to replace it, so if ShapeB has no vertex that close the
                ' placeholder itself is added.
                Dim BestLink As New LineComponent(New PointD(-10000, 0), New PointD(10000, 0), False)
                For Each ShapeBVertex In ShapeB.GetAllVerticies
                    Dim CurrentLink As New VectorComponent
                    CurrentLink.GenerateFromStartPointEndPoint(ShapeAVertex, ShapeBVertex)
                    If CurrentLink.Magnitude < BestLink.Length Then
                        ' Fresh PointD copies are stored instead of the vertex objects taken from
                        ' the shapes.
                        BestLink.StartPoint = New PointD(ShapeAVertex.X, ShapeAVertex.Y)
                        BestLink.EndPoint = New PointD(ShapeBVertex.X, ShapeBVertex.Y)
                    End If
                Next
                ResultingLinks.Add(BestLink)
            Next
            Return ResultingLinks.ToArray
        End Function

#End Region

#Region "Generate Traversing Curves"

        ''' <summary>
        ''' Builds a chain of arcs centred on SourceCenterPoints in which each radius is the centre
        ''' spacing minus the previous radius, so that neighbouring arcs meet. With centres 4 apart
        ''' and RadiiOffset 0.5, the radii run 2.5, 1.5, 2.5 and so on. StartAngle and EndAngle
        ''' replace the start of the first arc and the end of the last arc.
        ''' </summary>
        Public Shared Function GenerateTraversingCurveList(ByVal SourceCenterPoints() As PointD, _
                                                            ByVal InvertCurves As Boolean, _
                                                            ByVal StartAngle As Double, _
                                                            ByVal EndAngle As Double, _
                                                            ByVal RadiiOffset As Double) As RadiusComponent()
            Dim ResultingRadii As New List(Of RadiusComponent)
            Dim CurrentRadius As Double
            ' Fewer than two centres leave the spacing undefined, and an empty array is returned.
            If SourceCenterPoints.Length >= 2 Then
                Dim PreviousVector As New VectorComponent
                For RadiusPointIndex As Integer = 0 To SourceCenterPoints.GetUpperBound(0)
                    Dim IsValidRadius As Boolean = True
                    If RadiusPointIndex > 0 Then
                        ' From the second centre on, an arc is emitted only if the distance from
                        ' the previous centre is not less than the radius carried over.
                        If PreviousVector.Magnitude < CurrentRadius Then
                            IsValidRadius = False
                        End If
                    End If
                    If IsValidRadius Then

                        Dim CurrentRadiusComponent As New RadiusComponent
                        Dim CurrentVector As New VectorComponent
                        Dim PreviousHalfCurveVector As New VectorComponent
                        Dim NextHalfCurveVector As New VectorComponent

                        Select Case RadiusPointIndex
                            ' The first radius is half the distance to the next centre plus
                            ' RadiiOffset; the half-curve vectors point back towards and forward
                            ' along that spacing.
                            Case 0
                                CurrentVector.GenerateFromStartPointEndPoint(SourceCenterPoints(RadiusPointIndex), SourceCenterPoints(RadiusPointIndex + 1))
                                PreviousHalfCurveVector.GenerateFromMagnitudeAndDirection(CurrentVector.Magnitude / 2, CurrentVector.Direction + PI)
                                NextHalfCurveVector.GenerateFromMagnitudeAndDirection(CurrentVector.Magnitude / 2, CurrentVector.Direction)
                                CurrentRadius = CurrentVector.Magnitude / 2 + RadiiOffset
                            ' The last centre has no next point, so both half-curve directions
                            ' come from the vector leading into it, and CurrentVector keeps its
                            ' default.
                            Case SourceCenterPoints.GetUpperBound(0)
                                PreviousHalfCurveVector.GenerateFromMagnitudeAndDirection(CurrentRadius, PreviousVector.Direction + PI)
                                NextHalfCurveVector.GenerateFromMagnitudeAndDirection(CurrentRadius, PreviousVector.Direction)
                            ' Interior centres look back along the incoming vector and forward
                            ' along the outgoing one, both at the carried radius.
                            Case Else
                                CurrentVector.GenerateFromStartPointEndPoint(SourceCenterPoints(RadiusPointIndex), SourceCenterPoints(RadiusPointIndex + 1))
                                PreviousHalfCurveVector.GenerateFromMagnitudeAndDirection(CurrentRadius, PreviousVector.Direction + PI)
                                NextHalfCurveVector.GenerateFromMagnitudeAndDirection(CurrentRadius, CurrentVector.Direction)
                        End Select

                        ' A non-positive radius produces no arc; the spacing is then carried as
                        ' the next radius instead.
                        If CurrentRadius > 0 Then
                            CurrentRadiusComponent.CenterPoint = SourceCenterPoints(RadiusPointIndex)
                            CurrentRadiusComponent.Radius = CurrentRadius
                            ' Even and odd indexes use opposite comparisons, and InvertCurves
                            ' swaps which parity gets which. This makes neighbouring arcs wind in
                            ' opposite senses, so the chain bulges to alternate sides.
                            If InvertCurves = True Then
                                If RadiusPointIndex Mod 2 <> 0 Then
                                    If NextHalfCurveVector.AbsoluteDirection < PreviousHalfCurveVector.AbsoluteDirection Then
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        ' When the end direction would sit numerically below the
                                        ' start, 2π is added so that EndAngle lies beyond
                                        ' StartAngle for this parity.
                                        CurrentRadiusComponent.EndAngle = 2 * PI + NextHalfCurveVector.AbsoluteDirection
                                    Else
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        CurrentRadiusComponent.EndAngle = NextHalfCurveVector.AbsoluteDirection
                                    End If
                                Else
                                    If NextHalfCurveVector.AbsoluteDirection > PreviousHalfCurveVector.AbsoluteDirection Then
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        CurrentRadiusComponent.EndAngle = 2 * PI + NextHalfCurveVector.AbsoluteDirection
                                    Else
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        CurrentRadiusComponent.EndAngle = NextHalfCurveVector.AbsoluteDirection
                                    End If
                                End If
                            Else
                                If RadiusPointIndex Mod 2 = 0 Then
                                    If NextHalfCurveVector.AbsoluteDirection < PreviousHalfCurveVector.AbsoluteDirection Then
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        CurrentRadiusComponent.EndAngle = 2 * PI + NextHalfCurveVector.AbsoluteDirection
                                    Else
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        CurrentRadiusComponent.EndAngle = NextHalfCurveVector.AbsoluteDirection
                                    End If
                                Else
                                    If NextHalfCurveVector.AbsoluteDirection > PreviousHalfCurveVector.AbsoluteDirection Then
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        CurrentRadiusComponent.EndAngle = 2 * PI + NextHalfCurveVector.AbsoluteDirection
                                    Else
                                        CurrentRadiusComponent.StartAngle = PreviousHalfCurveVector.AbsoluteDirection
                                        CurrentRadiusComponent.EndAngle = NextHalfCurveVector.AbsoluteDirection
                                    End If
                                End If
                            End If
                            ' The caller's angles override only the outer ends of the chain, so it
                            ' can begin and end exactly on the reference line.
                            If RadiusPointIndex = 0 Then
                                CurrentRadiusComponent.StartAngle = StartAngle
                            ElseIf RadiusPointIndex = SourceCenterPoints.GetUpperBound(0) Then
                                CurrentRadiusComponent.EndAngle = EndAngle
                            End If

                            ' The next radius is the remaining distance to the next centre. With a
                            ' spacing of 4 and a radius of 2.5, the next arc gets 1.5.
                            CurrentRadius = CurrentVector.Magnitude - CurrentRadiusComponent.Radius
                            ResultingRadii.Add(CurrentRadiusComponent)
                            PreviousVector = CurrentVector
                        Else
                            CurrentRadius = CurrentVector.Magnitude
                        End If
                    End If
                Next
            End If
            Return ResultingRadii.ToArray

        End Function

        ''' <summary>
        ''' Overloads forward to the full form, defaulting to no offset, a radius specification of
        ''' 0, NotSpecified, and no inversion unless one is given.
        ''' </summary>
        Public Shared Function GenerateUniformTraversingCurveList(ByVal ReferenceLine As LineComponent, ByVal Frequency As Integer) As RadiusComponent()
            Return GenerateUniformTraversingCurveList(ReferenceLine, Frequency, 0.0, 0.0, TraversingRadiusSpecificationTypes.NotSpecified, False)
        End Function

        Public Shared Function GenerateUniformTraversingCurveList(ByVal ReferenceLine As LineComponent, ByVal Frequency As Integer, ByVal InvertCurve As Boolean) As RadiusComponent()
            Return GenerateUniformTraversingCurveList(ReferenceLine, Frequency, 0.0, 0.0, TraversingRadiusSpecificationTypes.NotSpecified, InvertCurve)
        End Function

        Public Shared Function GenerateUniformTraversingCurveList(ByVal ReferenceLine As LineComponent, ByVal Frequency As Integer, ByVal RadiiOffset As Double, ByVal InvertCurve As Boolean) As RadiusComponent()
            Return GenerateUniformTraversingCurveList(ReferenceLine, Frequency, RadiiOffset, 0.0, TraversingRadiusSpecificationTypes.NotSpecified, InvertCurve)
        End Function

        ''' <summary>
        ''' Splits ReferenceLine into Frequency equal parts and lays it out as if horizontal from
        ''' its start. Each part gets a centre at its midpoint X, one part length above or below the
        ''' line, alternating. The arcs are built by GenerateTraversingCurveList and then rotated to
        ''' the line's direction. Frequency must be at least 1: with 0 the CenterList(0) access
        ''' below throws, and with 1 only one centre exists, so no arcs come back.
        ''' </summary>
        Public Shared Function GenerateUniformTraversingCurveList(ByVal ReferenceLine As LineComponent, ByVal Frequency As Integer, ByVal RadiiOffset As Double, ByVal RadiusSpecification As Double, ByVal RadiusSpecificationType As TraversingRadiusSpecificationTypes, ByVal InvertCurve As Boolean) As RadiusComponent()
            Dim CenterList As New List(Of PointD)


            Dim ReferenceLineVector = ReferenceLine.GetVector

            Dim StartAngle As Double = PI
            Dim EndAngle As Double = 2 * PI
            For I As Integer = 0 To Frequency - 1
                Dim CurrentX, CurrentY As Double
                ' Example: Length 12 and Frequency 3 give a part length of 4 and centres at StartX
                ' + 2, 6 and 10.
                CurrentX = ReferenceLine.StartX + (ReferenceLine.Length / Frequency) * (I + 1) - (ReferenceLine.Length / Frequency) / 2.0
                ' Without inversion even indexes sit above StartY and odd ones below; InvertCurve
                ' swaps the two. Only StartX and StartY of the line are used, because the
                ' orientation is applied by the rotation at the end.
                If InvertCurve = True Then
                    If I Mod 2 = 0 Then
                        CurrentY = ReferenceLine.StartY - (ReferenceLine.Length / Frequency)
                    Else
                        CurrentY = ReferenceLine.StartY + (ReferenceLine.Length / Frequency)
                    End If
                Else
                    If I Mod 2 = 0 Then
                        CurrentY = ReferenceLine.StartY + (ReferenceLine.Length / Frequency)
                    Else
                        CurrentY = ReferenceLine.StartY - (ReferenceLine.Length / Frequency)
                    End If
                End If
                Select Case RadiusSpecificationType
                    ' The distance from the line start to the first centre equals half the spacing
                    ' between the first two centres, so it plus RadiiOffset is the first arc's
                    ' radius. AlphaRadius always lowers the offset by the gap to
                    ' RadiusSpecification, because the gap is an absolute value. Example: part
                    ' length 4 gives a distance of √20 ≈ 4.472, and a specification of 4 with
                    ' offset 0 moves the offset to −0.472, so the first radius becomes 4.
                    Case TraversingRadiusSpecificationTypes.AlphaRadius
                        If I = 0 Then
                            Dim CurrentRadius As Double = Math.Sqrt((CurrentX - ReferenceLine.StartX) ^ 2 + (CurrentY - ReferenceLine.StartY) ^ 2) + RadiiOffset
                            Dim CurrentDeltaRadii As Double = Math.Abs(RadiusSpecification - CurrentRadius)
                            RadiiOffset = RadiiOffset - CurrentDeltaRadii
                        End If
                    ' BetaRadius always raises the offset by the same absolute gap. With the 4.472
                    ' distance and a specification of 5 the offset becomes +0.528, so the first
                    ' radius comes out at 5.
                    Case TraversingRadiusSpecificationTypes.BetaRadius
                        If I = 0 Then
                            Dim CurrentRadius As Double = Math.Sqrt((CurrentX - ReferenceLine.StartX) ^ 2 + (CurrentY - ReferenceLine.StartY) ^ 2) + RadiiOffset
                            Dim CurrentDeltaRadii As Double = Math.Abs(RadiusSpecification - CurrentRadius)
                            RadiiOffset = RadiiOffset + CurrentDeltaRadii
                        End If
                End Select
                CenterList.Add(New PointD(CurrentX, CurrentY))
            Next

            ' The end angles come from the horizontal distance over the end arc's radius: the
            ' distance plus offset, minus it for the last arc of an even Frequency, as radii
            ' alternate. If the offset pushes that ratio outside [-1, 1], Math.Acos returns NaN.
            StartAngle = Acos((CenterList(0).X - ReferenceLine.StartX) / (Math.Sqrt((CenterList(0).X - ReferenceLine.StartX) ^ 2 + (CenterList(0).Y - ReferenceLine.StartY) ^ 2) + RadiiOffset))
            EndAngle = Acos(((ReferenceLine.StartX + ReferenceLine.Length) - CenterList(CenterList.Count - 1).X) / (Math.Sqrt(((ReferenceLine.StartX + ReferenceLine.Length) - CenterList(CenterList.Count - 1).X) ^ 2 + (CenterList(CenterList.Count - 1).Y - ReferenceLine.StartY) ^ 2) + If(Frequency Mod 2 = 0, -RadiiOffset, RadiiOffset)))

            ' The Acos results are measured from the line; they are mapped onto the side that each
            ' end arc occupies. Non-inverted, the first centre lies above the line, so the start
            ' angle falls in the lower half (π plus the angle). The last centre lies above only
            ' when Frequency is odd, which gives 2π minus the angle.
            If InvertCurve = True Then
                StartAngle = PI - StartAngle
                If Frequency Mod 2 = 0 Then
                    EndAngle = 2 * PI - EndAngle
                Else
                    EndAngle = 0 + EndAngle
                End If
            Else
                StartAngle = PI + StartAngle
                If Frequency Mod 2 = 0 Then
                    EndAngle = 0 + EndAngle
                Else
                    EndAngle = 2 * PI - EndAngle
                End If
            End If


            ' RadiiOffset here is the value possibly adjusted by the Alpha or Beta case, so the
            ' first radius matches the angle calculation above.
            Dim ResultingRadiusList() As RadiusComponent = GenerateTraversingCurveList(CenterList.ToArray, InvertCurve, StartAngle, EndAngle, RadiiOffset)

            For Each CurrentRadii As RadiusComponent In ResultingRadiusList
                ' Every arc is rotated about the line start by the line's direction, turning the
                ' horizontal layout onto the real line.
                CurrentRadii.Rotate(New PointD(ReferenceLine.StartX, ReferenceLine.StartY), ReferenceLineVector.Direction)
            Next
            Return ResultingRadiusList
        End Function

        Public Shared Function ModifyTraversingCurveListRadii(ByVal SourceRadiusComponents() As RadiusComponent, ByVal RadiusOffsetAmount As Double) As RadiusComponent()
            Dim UpdatedResults As New List(Of RadiusComponent)
            For CurrentRadiusIndex As Integer = 0 To UBound(SourceRadiusComponents)
                Dim CurrentRadius As RadiusComponent = SourceRadiusComponents(CurrentRadiusIndex)

            Next
            If UpdatedResults.Count > 0 Then Return UpdatedResults.ToArray
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the angle from the arc's start to SourcePoint, measured about the centre, or −1
        ''' when the point is not on the arc's circle within 0.001 or no branch accepts it.
        ''' </summary>
        Public Shared Function GetSweepDistanceFromStart(ByVal SourceRadius As RadiusComponent, ByVal SourcePoint As PointD) As Double
            Dim TestVector As New VectorComponent
            TestVector.GenerateFromStartPointEndPoint(SourceRadius.CenterPoint, SourcePoint)
            If Math.Abs(TestVector.Magnitude - SourceRadius.Radius) < 0.001 Then
                ' For a hyper-extended arc the angles are compared through vectors'
                ' AbsoluteDirection, and 2π is added or subtracted when the point lies past the
                ' wrap relative to the start.
                If SourceRadius.IsHyperExtended = True Then
                    Dim StartVector As New VectorComponent
                    Dim EndVector As New VectorComponent
                    StartVector.GenerateFromMagnitudeAndDirection(SourceRadius.Radius, SourceRadius.StartAngle)
                    EndVector.GenerateFromMagnitudeAndDirection(SourceRadius.Radius, SourceRadius.EndAngle)

                    ' A positive sweep treats directions below the start as having wrapped once; a
                    ' negative sweep treats directions above the start that way.
                    If SourceRadius.SweepAngle > 0 Then
                        If TestVector.Direction < StartVector.AbsoluteDirection - 0.0001 And TestVector.Direction < EndVector.AbsoluteDirection + 0.0001 Then
                            Return Math.Abs(TestVector.Direction + (2 * PI) - StartVector.AbsoluteDirection)
                        ElseIf TestVector.Direction > StartVector.AbsoluteDirection - 0.0001 Then
                            Return Math.Abs(TestVector.Direction - StartVector.AbsoluteDirection)
                        End If
                    Else
                        If TestVector.Direction > StartVector.AbsoluteDirection + 0.0001 And TestVector.Direction > EndVector.AbsoluteDirection - 0.0001 Then
                            Return Math.Abs(TestVector.Direction - (2 * PI) - StartVector.AbsoluteDirection)
                        ElseIf TestVector.Direction < StartVector.AbsoluteDirection + 0.0001 Then
                            Return Math.Abs(TestVector.Direction - StartVector.AbsoluteDirection)
                        End If
                    End If
                Else
                    ' Directions 0 and 2π are the same ray; the test direction is snapped to
                    ' whichever of the two the arc's start or end uses, so the comparisons below
                    ' see it inside the arc.
                    If Math.Abs(TestVector.Direction) < 0.0001 And (Math.Abs(SourceRadius.StartAngle - 2 * Math.PI) < 0.0001 Or Math.Abs(SourceRadius.EndAngle - 2 * Math.PI) < 0.0001) Then
                        TestVector.Direction = 2 * PI
                    ElseIf Math.Abs(TestVector.Direction - 2 * Math.PI) < 0.0001 And (Math.Abs(SourceRadius.StartAngle) < 0.0001 Or Math.Abs(SourceRadius.EndAngle) < 0.0001) Then
                        TestVector.Direction = 0
                    End If

                    Dim ReferenceStartDeltaAngle As Double = -1.0
                    Dim ReferenceEndDeltaAngle As Double = -1.0
                    Dim DetalAngle As Double = -1.0
                    ' The start delta is computed only when IsPointOnLine accepts the point;
                    ' otherwise it stays at −1.
                    If SourceRadius.IsPointOnLine(SourcePoint) Then
                        Dim StartAngle As Double
                        ' When the arc's StartAngle lies below 0 or above 2π, the test direction
                        ' is moved by 2π into the same turn before subtracting.
                        If SourceRadius.SweepAngle > 0 And SourceRadius.StartAngle < 0 And TestVector.Direction > SourceRadius.StartAngle + 2 * PI - 0.0001 Then
                            StartAngle = TestVector.Direction - (2 * PI)
                        ElseIf SourceRadius.SweepAngle > 0 And SourceRadius.StartAngle > 2 * PI And TestVector.Direction > SourceRadius.StartAngle - 2 * PI - 0.0001 Then
                            StartAngle = TestVector.Direction + (2 * PI)
                        ElseIf SourceRadius.SweepAngle < 0 And SourceRadius.StartAngle > 2 * PI And TestVector.Direction < SourceRadius.StartAngle - 2 * PI + 0.0001 Then
                            StartAngle = TestVector.Direction + (2 * PI)
                        ElseIf SourceRadius.SweepAngle < 0 And SourceRadius.StartAngle < 0 And TestVector.Direction < SourceRadius.StartAngle + 2 * PI + 0.0001 Then
                            StartAngle = TestVector.Direction - (2 * PI)
                        Else
                            StartAngle = TestVector.Direction
                        End If
                        ' Example: StartAngle 0, a positive sweep and a point at direction π/4
                        ' give a delta of π/4. A delta whose sign differs from the sweep is
                        ' shifted by 2π.
                        ReferenceStartDeltaAngle = StartAngle - SourceRadius.StartAngle
                        If ReferenceStartDeltaAngle <> 0 AndAlso (ReferenceStartDeltaAngle > 0) <> (SourceRadius.SweepAngle > 0) Then
                            ReferenceStartDeltaAngle = ReferenceStartDeltaAngle + (2 * PI)
                        End If
                    End If


                    If SourceRadius.SweepAngle > 0 Then
                        If TestVector.Direction > SourceRadius.StartAngle - 0.0001 And TestVector.Direction < SourceRadius.EndAngle + 0.0001 Then
                            ReferenceEndDeltaAngle = Math.Abs(TestVector.Direction - SourceRadius.StartAngle)
                        End If
                    ElseIf TestVector.Direction < SourceRadius.StartAngle + 0.0001 And TestVector.Direction > SourceRadius.EndAngle - 0.0001 Then
                        ReferenceEndDeltaAngle = Math.Abs(TestVector.Direction - SourceRadius.StartAngle)
                    End If
                    ' Only the start delta is returned.
                    Return ReferenceStartDeltaAngle
                End If
            End If
            Return -1.0
        End Function

#End Region

        ''' <summary>
        ''' Reads the text written by PointDToString, taking X between "X=" and "|" and Y between
        ''' "Y=" and "}". Example: "{X=1.5|Y=-2}" gives (1.5, −2). Provider should match the one
        ''' used for writing; strings without these markers can make Substring or Double.Parse
        ''' throw.
        ''' </summary>
        Public Shared Function ParsePointD(ByVal SourceString As String, ByVal Provider As IFormatProvider) As PointD
            Dim ResultingPoint As PointD = PointD.Empty
            ResultingPoint = New PointD(Double.Parse(SourceString.Substring(SourceString.IndexOf("X=") + 2, SourceString.IndexOf("|") - (SourceString.IndexOf("X=") + 2)), Provider), _
                                                  Double.Parse(SourceString.Substring(SourceString.IndexOf("Y=") + 2, SourceString.IndexOf("}") - (SourceString.IndexOf("Y=") + 2)), Provider))
            Return ResultingPoint
        End Function

        ''' <summary>
        ''' The "|" separator keeps X and Y apart even under providers whose decimal separator is a
        ''' comma.
        ''' </summary>
        Public Shared Function PointDToString(ByVal SourcePoint As PointD, ByVal Provider As IFormatProvider) As String
            Return String.Concat(New String() {"{X=", SourcePoint.X.ToString(Provider), "|Y=", SourcePoint.Y.ToString(Provider), "}"})
        End Function

#Region "Rotations"

        ''' <summary>
        ''' Rotates point about rotationPoint by angle in radians: translate to the pivot, apply the
        ''' rotation matrix, translate back. Example: (2,0) about (1,0) by π/2 becomes (1,1).
        ''' </summary>
        Public Shared Function RotatePointD(ByVal rotationPoint As PointD, ByVal point As PointD, ByVal angle As Double) As PointD
            Dim sinTemp As Double = Math.Sin(angle)
            Dim cosTemp As Double = Math.Cos(angle)
            ' The rotated offsets pass through Single, so results carry single precision before
            ' the pivot is added back.
            Dim tempX, tempY As Single

            point.X -= rotationPoint.X
            point.Y -= rotationPoint.Y

            tempX = Convert.ToSingle(point.X * cosTemp - point.Y * sinTemp)
            tempY = Convert.ToSingle(point.X * sinTemp + point.Y * cosTemp)

            point.X = tempX + rotationPoint.X
            point.Y = tempY + rotationPoint.Y

            Return point
        End Function

        ''' <summary>
        ''' Builds a new list of rotated copies; the source list is not modified.
        ''' </summary>
        Public Shared Function RotateSegementList(ByVal rotationPoint As PointD, ByVal angle As Double, ByVal segList As SegmentList) As SegmentList
            Dim newSegList As New SegmentList
            Dim startPoint, endPoint, tempPoint As PointD
            Dim tempSeg As LineSegment
            For Each curSeg As ISegment In segList
                ' Only line segments are copied; segments of any other type do not appear in the
                ' result.
                If curSeg.SegmentType = SegmentTypes.Line Then
                    tempSeg = CType(curSeg, LineSegment)
                    startPoint = RotatePointD(rotationPoint, New PointD(tempSeg.GetStartPoint), angle)
                    endPoint = RotatePointD(rotationPoint, New PointD(tempSeg.GetEndPoint), angle)
                    newSegList.AddLineSegment(Convert.ToSingle(startPoint.X), Convert.ToSingle(startPoint.Y), Convert.ToSingle(endPoint.X), Convert.ToSingle(endPoint.Y))

                End If
            Next
            Return newSegList
        End Function


#End Region

        ''' <summary>
        ''' Generates a segment list for a rectangle
        ''' </summary>
        ''' <param name="startX"></param>
        ''' <param name="startY"></param>
        ''' <param name="width"></param>
        ''' <param name="height"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function DrawRectangleSegments(ByVal startX As Single, ByVal startY As Single, ByVal width As Single, ByVal height As Single) As SegmentList
            ' Four segments laid end to end from (startX, startY): up the left side, across the
            ' top, down the right side and back along the bottom, so the outline closes on its
            ' starting point.
            Dim sList As New SegmentList
            sList.AddLineSegment(startX, startY, startX, startY + height)
            sList.AddLineSegment(startX, startY + height, startX + width, startY + height)
            sList.AddLineSegment(startX + width, startY + height, startX + width, startY)
            sList.AddLineSegment(startX + width, startY, startX, startY)
            Return sList

        End Function


        ''' <summary>
        ''' Flattens a layer into plain lines and arcs in a new layer of the same name. Lines and
        ''' arcs are added as the same objects, regions are expanded into their line and arc items
        ''' using the layer colour and the region's line style, and other item types are left out.
        ''' </summary>
        Public Function GenerateSimplifiedPrimesLayer(ByVal SourceLayer As LayerContainer) As LayerContainer
            Dim ResultingLayer As New LayerContainer(SourceLayer.sLayerName)
            For Each currentprimariy As ADrawItems In SourceLayer.oPrimes
                Dim CurrentConvertedCollection As New List(Of ADrawItems)
                ' The type is matched by its name string, so a derived class with a different name
                ' falls to no case and is dropped.
                Select Case currentprimariy.GetType.Name
                    Case "DrawLine"
                        CurrentConvertedCollection.Add(currentprimariy)
                    Case "DrawArc"
                        CurrentConvertedCollection.Add(currentprimariy)
                    Case "DrawRegion"
                        Dim currentdrawregion As DrawRegion = currentprimariy
                        For Each CurrentRegionItem As DrawRegion.RegionItem In currentdrawregion.RegionItems
                            Select Case CurrentRegionItem.Type
                                Case DrawRegion.RegionType.Line
                                    Dim CurrentRegionLine As DrawRegion.RegionLine = CurrentRegionItem.Item
                                    CurrentConvertedCollection.Add(New DrawLine(CurrentRegionLine.X1, CurrentRegionLine.Y1, CurrentRegionLine.X2, CurrentRegionLine.Y2, 0, SourceLayer.color, currentdrawregion.LineStyle))
                                Case DrawRegion.RegionType.Arc
                                    Dim CurrentRegionArc As DrawRegion.RegionArc = CurrentRegionItem.Item
                                    ' Angles are passed as 360 minus the region's StartAngle, and
                                    ' that value minus the region's EndAngle. Example: StartAngle
                                    ' 30 and EndAngle 90 become 330 and 240.
                                    CurrentConvertedCollection.Add(DrawArc.GenerateFromAbsoluteStartEndAngles(CurrentRegionArc.CenterX, CurrentRegionArc.CenterY, CurrentRegionArc.Radius, 360 - CurrentRegionArc.StartAngle, 360 - CurrentRegionArc.StartAngle - CurrentRegionArc.EndAngle, False, 0, SourceLayer.color, currentdrawregion.LineStyle))
                            End Select
                        Next
                End Select
                For Each CurrentConvertedPrime As ADrawItems In CurrentConvertedCollection
                    ResultingLayer.AddPrime(CurrentConvertedPrime)
                Next
            Next
            Return ResultingLayer
        End Function


        ''' <summary>
        ''' Forwards to the five-argument overload, passing 0.01 and 0.00001 for its last two
        ''' parameters.
        ''' </summary>
        Public Function GenerateUniformOffsettedLayer(ByVal SourceLayer As LayerContainer, ByVal OffsetAmount As Double, ByVal OffsettedLayerName As String) As LayerContainer
            Return GenerateUniformOffsettedLayer(SourceLayer, OffsetAmount, OffsettedLayerName, 0.01, 0.00001)


        End Function

    End Class
End Class
