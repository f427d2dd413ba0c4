' Provides geometry and measurement helpers for shape work: unit and area conversions,
' tolerance-based point and angle comparisons, side-of-line, crossing-number and winding-number
' tests against a vertex list, point-to-line distance, angular sorting and a polygon centroid.
' GetWindingNumber builds on IsPointLeftOrRightOfLine, and EllipseCalculator builds on
' SolvePythagorian. EllipseCalculator models one quadrant of an ellipse as two circular arcs. Each
' constructor runs Initialize, which resets output to -1 sentinels, derives the missing radius and
' angle from the sub axes and one arc radius or from defaults, then sets IsValid. Its rise and
' angle queries read that shared state, so they are meaningful only when IsValid is True.
Imports ZALDETIA.Framework.DataTypes
Imports System.Drawing
Imports System.Globalization
Imports System.Math

Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports System.Security.Principal
Imports ZALDETIA.Interface
Imports System.Reflection

Imports WindowLibrary = WeltaRia

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary
    Partial Public Class MathHelpers
        ''' <summary>
        ''' Chooses how a negative value is rounded; the three-argument Round overload passes
        ''' UpFromZero, and the Single overloads here only forward the choice.
        ''' </summary>
        Public Enum NegativeNumberRoundingOptions
            ''' <summary>
            ''' Round up towards zero.  -2.5 rounds to -2
            ''' </summary>
            UpToZero

            ''' <summary>
            ''' Round up away from zero.  -2.5 rounds to -3
            ''' </summary>
            UpFromZero
        End Enum

        ''' <summary>
        ''' Convenience overload for Single values that fixes the negative-rounding option to
        ''' UpFromZero, so negative halves move away from zero unless the four-argument form is
        ''' called.
        ''' </summary>
        Public Shared Function Round(ByVal SourceValue As Single, ByVal Tolerance As Single, _
            ByVal RoundingDirection As GeneralMath.RoundDirection) As Single
            Return Round(SourceValue, Tolerance, RoundingDirection, SharedLibrary.MathHelpers.NegativeNumberRoundingOptions.UpFromZero)
        End Function

        Public Shared Function Round(ByVal SourceValue As Single, ByVal Tolerance As Single, _
            ByVal RoundingDirection As GeneralMath.RoundDirection, _
            ByVal NegativeValueRoundingOption As SharedLibrary.MathHelpers.NegativeNumberRoundingOptions) As Single
            ' Widens both values to Double, lets the four-argument Round with the same direction
            ' and option do the work, and narrows the result back to Single, so any precision
            ' beyond Single is lost on return.
            Return CSng(Round(CDbl(SourceValue), CDbl(Tolerance), RoundingDirection, NegativeValueRoundingOption))
        End Function

        Public Shared Function ConvertRadiansToDegrees(ByVal RadianValue As Double) As Double
            ' Multiplies by 180/π; for example π returns 180 and π/2 returns 90.
            Return RadianValue * (180 / PI)
        End Function

        Public Shared Function ConvertDegreesToRadians(ByVal DegreeValue As Double) As Double
            ' Multiplies by π/180; for example 180 returns π.
            Return DegreeValue * (PI / 180)
        End Function

        Public Shared Function CalcuatePerimeter(ByVal Width As Double, _
            ByVal Height As Double) As Double
            Dim ReturnValue As Double

            ' Sum of all four sides of a rectangle; a 30 by 40 rectangle gives 140.
            ReturnValue = (2 * Width) + (2 * Height)

            Return ReturnValue

        End Function

        Public Shared Function CalculateArea(ByVal Width As Double, _
            ByVal Height As Double) As Double
            Return Width * Height
        End Function

        Public Shared Function CalculateSqFtArea(ByVal WidthInInches As Double, _
            ByVal HeightInInches As Double) As Double
            ' Area in square inches divided by 144, the number of square inches in a square foot;
            ' a 24 by 36 inch opening gives 864 / 144 = 6.
            Return CalculateArea(WidthInInches, HeightInInches) / 144
        End Function


        Public Shared Function CalculateUnitedInch(ByVal Width As Double, _
            ByVal Height As Double) As Double
            ' Adds width and height; a 30 by 40 opening gives 70.
            Return Width + Height
        End Function

        ''' <summary>
        ''' Takes two sides of a triangle and solves for the third side.
        ''' </summary>
        ''' <param name="A">The first triangular side.  Use double.Epsilon to solve for this side.</param>
        ''' <param name="B">The second triangular side.  Use double.Epsilon to solve for this side.</param>
        ''' <param name="C">The third triangular side.  Use double.Epsilon to solve for this side.</param>
        ''' <returns>The length of the side not specified or -1 if there is an error.</returns>
        Public Shared Function SolvePythagorian(ByVal A As Double, ByVal B As Double, ByVal C As Double) As Double
            ' Double.Epsilon marks the unknown side and is matched by exact equality, so a real
            ' length of 0 is treated as known. A is tested first, then B, then C, so only the
            ' first marked side is solved.
            If A = Double.Epsilon Then
                ' Double is a value type, so IsNothing is False for any value here and the inner
                ' test passes whenever A is the marker; And also evaluates both operands.
                If Not IsNothing(B) And Not IsNothing(C) Then
                    ' C is the hypotenuse: with B = 3 and C = 5 this returns Sqrt(25 - 9) = 4. If
                    ' C is shorter than the known leg the difference is negative and Math.Sqrt
                    ' returns NaN rather than -1.
                    Return Math.Sqrt((Math.Pow(C, 2) - Math.Pow(B, 2)))
                End If
            ElseIf B = Double.Epsilon Then
                If Not IsNothing(A) And Not IsNothing(C) Then
                    ' Same as the A case with the legs swapped: A = 6 and C = 10 give 8.
                    Return Math.Sqrt((Math.Pow(C, 2) - Math.Pow(A, 2)))
                End If
            ElseIf C = Double.Epsilon Then
                If Not IsNothing(A) And Not IsNothing(B) Then
                    ' Solving for the hypotenuse needs no ordering of the legs: A = 3 and B = 4
                    ' give 5.
                    Return Math.Sqrt(Math.Pow(A, 2) + Math.Pow(B, 2))
                End If
            End If

            ' Reached only when none of the three arguments equals Double.Epsilon.
            Return -1
        End Function

        ''' <summary>
        ''' NotSpecified also serves as the result for a point lying on the line within the 0.001
        ''' band used by IsPointLeftOrRightOfLine.
        ''' </summary>
        Public Enum LeftOrRight
            NotSpecified
            Left
            Right
        End Enum

        ''' <summary>
        ''' Determines whether the Source point is to the left or the right
        ''' of the line that is based on the LineStart and End point.
        ''' </summary>
        ''' <param name="LineStartPoint">The first point that makes up the Line.</param>
        ''' <param name="LineEndPoint">The second point that makes up the Line.</param>
        ''' <param name="TestPoint">The point that is being tested.</param>
        ''' <returns>Left or Right, or NotSpecified if the point is on the line.</returns>
        Public Shared Function IsPointLeftOrRightOfLine(ByVal LineStartPoint As PointD, _
                                                           ByVal LineEndPoint As PointD, _
                                                           ByVal TestPoint As PointD) As MathHelpers.LeftOrRight
            ' Two-dimensional cross product of the line direction with the vector from the start
            ' to the test point. For a line from (0,0) to (1,0) and a test point (0,1) it is 1*1 -
            ' 0*0 = 1, so the point is Left, meaning a counterclockwise turn from the line
            ' direction in standard axes.
            Dim Result As Double = (((LineEndPoint.X - LineStartPoint.X) * (TestPoint.Y - LineStartPoint.Y)) - ((TestPoint.X - LineStartPoint.X) * _
                                    (LineEndPoint.Y - LineStartPoint.Y)))

            ' The cross product equals line length times perpendicular distance, and the 0.001
            ' band is not divided by the length, so a short line has a wider on-line band than a
            ' long one.
            If Math.Abs(0 - Result) >= 0.001 Then
                If Result > 0 Then
                    Return MathHelpers.LeftOrRight.Left
                ElseIf Result < 0 Then
                    Return MathHelpers.LeftOrRight.Right
                End If
            End If

            Return MathHelpers.LeftOrRight.NotSpecified
        End Function

        ''' <summary>
        ''' Tests whether an angle is within 0.0001 radian of zero, ignoring its sign; with
        ''' MatchOnTwoPi set, whole turns are also removed so values near 2π, 4π and so on count as
        ''' zero.
        ''' </summary>
        Public Shared Function AngleIsZero(ByVal Radians As Double, ByVal MatchOnTwoPi As Boolean) As Boolean
            Radians = Math.Abs(Radians)

            If MatchOnTwoPi Then
                ' Each pass subtracts one full turn and drops the sign. For 2π - 0.00005 the loop
                ' runs once and leaves 0.00005, which passes the test below; without MatchOnTwoPi
                ' the same value returns False. The loop runs once per full turn, so large inputs
                ' take proportionally many passes.
                While Radians > 2 * Math.PI - 0.0001
                    Radians = Math.Abs(Radians - 2 * Math.PI)
                End While
            End If

            If Radians < 0.0001 Then
                Return True
            Else
                Return False
            End If

        End Function

        Public Shared Function PointsAreEqual(ByVal Point1 As PointD, ByVal Point2 As PointD) As Boolean
            ' Each axis must differ by less than 0.001; a gap of exactly 0.001 on either axis
            ' makes the points unequal.
            If Not (Math.Abs(Point1.X - Point2.X) < 0.001) OrElse Not (Math.Abs(Point1.Y - Point2.Y) < 0.001) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Returns the number of times a ray from the point crosses the edges of the outer points.
        ''' </summary>
        ''' <remarks>An odd value represents a point inside of the set of verticies.</remarks>
        Public Shared Function GetCrossingNumber(ByVal SourcePoint As PointD, ByVal OuterPoints() As PointD) As Integer
            Dim IntersectionCount As Integer = 0
            Dim LineIntersectX As Double
            ' The test point and every vertex are rounded with GetGenericLinePrecision as the
            ' tolerance and direction Nearest, so values that differ only below that precision
            ' compare alike in the Y tests. The rounded copies go into a new list and the caller's
            ' array is left as it is.
            Dim NormalizedSourcePoint As PointD = New PointD(Round(SourcePoint.X, GetGenericLinePrecision, GeneralMath.RoundDirection.Nearest), Round(SourcePoint.Y, GetGenericLinePrecision, GeneralMath.RoundDirection.Nearest))
            Dim NormalizedOuterPoints As New List(Of PointD)
            Dim OuterPointIndex As Integer

            For Each OuterPoint As PointD In OuterPoints
                NormalizedOuterPoints.Add(New PointD(Round(OuterPoint.X, GetGenericLinePrecision, GeneralMath.RoundDirection.Nearest), Round(OuterPoint.Y, GetGenericLinePrecision, GeneralMath.RoundDirection.Nearest)))
            Next

            ' Only consecutive pairs are tested, so the closing edge from the last vertex back to
            ' the first counts only when the caller repeats the first vertex at the end. Fewer
            ' than two vertices means no edges and a result of 0.
            For OuterPointIndex = 0 To NormalizedOuterPoints.Count - 2
                Dim OuterPoint As PointD = NormalizedOuterPoints(OuterPointIndex)

                ' An upward edge includes its lower end and excludes its upper end, and a downward
                ' edge the reverse, so a ray through a shared vertex is counted once and
                ' horizontal edges never match. The ray runs from the point in the +X direction.
                If (OuterPoint.Y <= NormalizedSourcePoint.Y And NormalizedOuterPoints(OuterPointIndex + 1).Y > NormalizedSourcePoint.Y) Or _
                    NormalizedOuterPoints(OuterPointIndex).Y > NormalizedSourcePoint.Y And NormalizedOuterPoints(OuterPointIndex + 1).Y <= NormalizedSourcePoint.Y Then
                    ' LineIntersectX holds the fraction of the way along the edge at which it
                    ' reaches the point's Y, between 0 and 1; the Y condition above keeps the
                    ' denominator from being zero. For an edge from (0,0) to (0,10) and a point at
                    ' Y = 5 it is 0.5.
                    LineIntersectX = (NormalizedSourcePoint.Y - NormalizedOuterPoints(OuterPointIndex).Y) / (NormalizedOuterPoints(OuterPointIndex + 1).Y - NormalizedOuterPoints(OuterPointIndex).Y)

                    ' Interpolates the edge's X at that fraction and counts the edge when the
                    ' point lies strictly left of it; with the edge above and a point at (-1,5),
                    ' the crossing X is 0 and -1 < 0 counts. A point exactly on the edge is not
                    ' counted.
                    If NormalizedSourcePoint.X < NormalizedOuterPoints(OuterPointIndex).X + (LineIntersectX * (NormalizedOuterPoints(OuterPointIndex + 1).X - NormalizedOuterPoints(OuterPointIndex).X)) Then
                        'The pointer left crosses
                        IntersectionCount = IntersectionCount + 1
                    End If
                End If
            Next

            Return IntersectionCount
        End Function

        ''' <summary>
        ''' Returns the winding number of the point against the set of outerpoints.  0 being outside of the outerpoints.
        ''' </summary>
        ''' <remarks>This method returns a signed integer where a positive value represents point CCW
        ''' and a negative value represents a point CW.  0 represents a point outside of the 
        ''' set of verticies.</remarks>
        Public Shared Function GetWindingNumber(ByVal SourcePoint As PointD, ByVal OuterPoints() As PointD) As Integer
            Dim WindingCount As Integer = 0
            Dim OuterPointIndex As Integer

            ' Uses the raw coordinates, unlike GetCrossingNumber, and also walks consecutive pairs
            ' only, so the closing edge must be supplied as a repeated first vertex.
            For OuterPointIndex = 0 To OuterPoints.Length - 2
                ' An edge that starts at or below the point and ends above it crosses upward and
                ' adds one when the point is Left of it. Points within the side test's tolerance
                ' come back NotSpecified and add nothing.
                If OuterPoints(OuterPointIndex).Y <= SourcePoint.Y Then
                    If OuterPoints(OuterPointIndex + 1).Y > SourcePoint.Y Then
                        If MathHelpers.IsPointLeftOrRightOfLine(OuterPoints(OuterPointIndex), OuterPoints(OuterPointIndex + 1), SourcePoint) = MathHelpers.LeftOrRight.Left Then
                            WindingCount = WindingCount + 1
                        End If
                    End If
                ElseIf OuterPoints(OuterPointIndex + 1).Y <= SourcePoint.Y Then
                    ' Reached for an edge that starts above the point and ends at or below it, a
                    ' downward crossing; it subtracts one when the point is Right. A unit square
                    ' listed counterclockwise with its first vertex repeated gives +1 for
                    ' (0.5,0.5), clockwise gives -1, and an outside point nets 0.
                    If MathHelpers.IsPointLeftOrRightOfLine(OuterPoints(OuterPointIndex), OuterPoints(OuterPointIndex + 1), SourcePoint) = MathHelpers.LeftOrRight.Right Then
                        WindingCount = WindingCount - 1
                    End If
                End If
            Next

            Return WindingCount
        End Function

        Public Shared Function RoundToFraction(ByVal Value As Single, ByVal Tolerance As Single) As Single
            Dim NumberOfDecimalPlaces As Integer
            Dim DecimalIndex As Integer

            ' First rounds to the tolerance step with GeneralMath.Round; the function name holds
            ' the interim result.
            RoundToFraction = GeneralMath.Round(Value, Tolerance, GeneralMath.RoundDirection.Nearest)

            Dim StringValue As String = Tolerance.ToString(CultureInfo.InvariantCulture)

            ' Counts the tolerance's decimal places from its invariant-culture text, which uses
            ' '.' as the separator: 0.125 prints as "0.125", the dot is at index 1, so 5 - 1 - 1 =
            ' 3 places. A whole-number tolerance such as 1 has no dot and gives 0.
            DecimalIndex = StringValue.IndexOf(".")
            NumberOfDecimalPlaces = 0

            If DecimalIndex >= 0 Then
                NumberOfDecimalPlaces = StringValue.Length - DecimalIndex - 1
            End If

            ' The second rounding trims binary noise left by the first step to the tolerance's
            ' decimal places, so a step of 0.125 yields at most three decimals.
            RoundToFraction = Convert.ToSingle(Math.Round(RoundToFraction, NumberOfDecimalPlaces))

        End Function

        Public Shared Function Calculate2DMagnitude(ByVal PointOne As PointD, ByVal PointTwo As PointD) As Double
            Dim Child As PointD

            Child.X = PointTwo.X - PointOne.X
            Child.Y = PointTwo.Y - PointOne.Y

            ' Euclidean distance between the two points: (0,0) to (3,4) gives 5.
            Return Math.Sqrt((Child.X * Child.X) + (Child.Y * Child.Y))
        End Function

        ''' <summary>
        ''' Given a point and a line generate the shortest distance from the point
        ''' to the line or segment line.
        ''' </summary>
        ''' <param name="SourcePoint">The point from which you are taking the distance.</param>
        ''' <param name="SourceLineStartPoint">The first point in the line or segment.</param>
        ''' <param name="SourceLineEndPoint">The second point in the line or segment.</param>
        ''' <returns>Returns the distance between the point and the line.</returns>
        Public Shared Function CalculatePointToLineDistance(ByVal SourcePoint As PointD, ByVal SourceLineStartPoint As PointD, ByVal SourceLineEndPoint As PointD) As Double
            Dim Distance As Double = 0.0F
            Dim LineCoefficient_A As Double
            Dim LineCoefficient_B As Double
            Dim LineCoefficientC As Double

            ' Coefficients of the line through both points in the form A*x + B*y + C = 0; (A, B)
            ' is the line direction turned a quarter turn counterclockwise.
            LineCoefficient_A = SourceLineStartPoint.Y - SourceLineEndPoint.Y
            LineCoefficient_B = SourceLineEndPoint.X - SourceLineStartPoint.X

            'Calculate the constant term of the source line equation
            LineCoefficientC = SourceLineStartPoint.X * SourceLineEndPoint.Y - SourceLineEndPoint.X * SourceLineStartPoint.Y

            ' The numerator is not made absolute, so the result is signed: for a line from (0,0)
            ' to (1,0), A = 0, B = 1, C = 0 and the point (0,1) gives +1 while (0,-1) gives -1;
            ' positive matches the Left side. The distance is to the infinite line through both
            ' points, not clamped to the segment. Identical start and end points make numerator
            ' and denominator 0 and the result NaN.
            Distance = (LineCoefficient_A * SourcePoint.X + LineCoefficient_B * SourcePoint.Y + LineCoefficientC) / Math.Sqrt((Math.Pow(Math.Abs(LineCoefficient_A), 2) + Math.Pow(LineCoefficient_B, 2)))

            Return Distance
        End Function

        ''' <summary>
        ''' Get the distance between two points on a plane in all planes 
        ''' @ our discrete units.
        ''' </summary>
        ''' <param name="PointOne">The first point.</param>
        ''' <param name="PointTwo">The second point.</param>
        ''' <returns>The distance between the points @ the discrete units.</returns>
        Public Shared Function GetDistanceBetweenPoints(ByVal PointOne As PointD, ByVal PointTwo As PointD) As Double
            ' Delegates to PointD.DistanceTo; Calculate2DMagnitude computes the plain Euclidean
            ' distance itself.
            Return PointOne.DistanceTo(PointTwo)
        End Function

        Public Shared Function GetVectorArcTan(ByVal SourceVector As PointD) As Double
            Dim ArcTan As Double

            ' A zero vector has no direction, so NaN is returned instead of the 0 that Math.Atan2
            ' would give.
            If SourceVector.X = 0 And SourceVector.Y = 0 Then
                Return Double.NaN
            Else
                ArcTan = Math.Atan2(SourceVector.Y, SourceVector.X)
                ' Math.Atan2 returns a value in (-π, π]; adding a full turn for negative Y maps
                ' results into [0, 2π). For (0,-1), -π/2 becomes 3π/2; for (-1,0) Y is not
                ' negative and π is returned.
                If SourceVector.Y < 0 Then ArcTan += 2 * Math.PI
                Return ArcTan
            End If
        End Function

        Public Shared Function GetSortedPointsClockwise(ByVal CenterPoint As PointD, ByVal SourcePoints() As PointD) As PointD()
            Dim SortedPoints As New List(Of PointD)
            ' Vectors is declared with UBound as its upper bound, so it has one slot per source
            ' point; an empty input gives UBound -1, empty arrays throughout and an empty result.
            Dim Vectors(UBound(SourcePoints)) As Double
            Dim SortedVectors As New List(Of Double)

            For VectorIndex As Integer = 0 To UBound(SourcePoints)
                Dim Vector As New VectorComponent
                Vector.GenerateFromStartPointEndPoint(CenterPoint, SourcePoints(VectorIndex))
                ' Direction of the vector from the centre to each point, as computed by
                ' VectorComponent; the result is ordered ascending by this value.
                Vectors(VectorIndex) = Vector.Direction
            Next

            SortedVectors = New List(Of Double)(Vectors)
            SortedVectors.Sort()

            Dim UsedIndexes(UBound(SourcePoints)) As Boolean

            For Each SortedVector As Double In SortedVectors
                ' Points with equal direction share a value, so IndexOf alone would find the first
                ' one every time; UsedIndexes skips indices already taken and searches again from
                ' the next index, so each source point appears once and equal directions keep
                ' their original relative order.
                Dim PointIndex As Integer = Array.IndexOf(Vectors, SortedVector)
                While UsedIndexes(PointIndex)
                    PointIndex = Array.IndexOf(Vectors, SortedVector, PointIndex + 1)
                End While
                UsedIndexes(PointIndex) = True
                SortedPoints.Add(SourcePoints(PointIndex))
            Next

            Return SortedPoints.ToArray

        End Function

        Public Shared Function CalculateCenterOfMass(ByVal SourceVerticies() As PointD) As PointD
            Dim A As Double
            Dim CenterOfMass As PointD = New PointD(0, 0)

            ' ReDim Preserve grows the local array by one slot and copies the first vertex into
            ' it, closing the polygon so the loops can pair each vertex with the next. The
            ' parameter is ByVal, so the caller's variable keeps its original array.
            ReDim Preserve SourceVerticies(SourceVerticies.Length)
            SourceVerticies(SourceVerticies.Length - 1) = SourceVerticies(0)

            A = 0

            ' Shoelace sum: after halving, A is the signed area, positive for counterclockwise
            ' vertex order and negative for clockwise.
            For outeridx As Integer = 0 To (SourceVerticies.Length - 2) Step 1
                A = A + ((SourceVerticies(outeridx).X * SourceVerticies(outeridx + 1).Y) - (SourceVerticies(outeridx + 1).X * SourceVerticies(outeridx).Y))
            Next
            A = A * 0.5

            For outeridx As Integer = 0 To (SourceVerticies.Length - 2) Step 1
                CenterOfMass.X = CenterOfMass.X + ((SourceVerticies(outeridx).X + _
                    SourceVerticies(outeridx + 1).X) * _
                    ((SourceVerticies(outeridx).X * SourceVerticies(outeridx + 1).Y) - _
                    (SourceVerticies(outeridx + 1).X * SourceVerticies(outeridx).Y)))
            Next

            ' Both centroid sums are divided by 6A, so the sign of A cancels and vertex order does
            ' not matter. For the square (0,0), (2,0), (2,2), (0,2) the cross terms are 0, 4, 4,
            ' 0, A = 4, the X sum is 24 and 24 / 24 = 1, giving (1,1). Collinear vertices make A
            ' zero and the result non-finite.
            CenterOfMass.X = CenterOfMass.X * (1 / (6 * A))

            For outeridx As Integer = 0 To (SourceVerticies.Length - 2) Step 1
                CenterOfMass.Y = CenterOfMass.Y + ((SourceVerticies(outeridx).Y + _
                    SourceVerticies(outeridx + 1).Y) * _
                    ((SourceVerticies(outeridx).X * SourceVerticies(outeridx + 1).Y) _
                    - (SourceVerticies(outeridx + 1).X * SourceVerticies(outeridx).Y)))
            Next

            CenterOfMass.Y = CenterOfMass.Y * (1 / (6 * A))

            Return CenterOfMass
        End Function

        ''' <summary>
        ''' Works in one quadrant: the sub axes are the distances from the centre to the curve along
        ''' X and Y, the curve near the end of the longer sub axis follows the minor radius and the
        ''' rest follows the major radius. Results are read through the properties after
        ''' construction; radii and angles of -1 mean no valid solution.
        ''' </summary>
        Public Class EllipseCalculator
            ''' <summary>
            ''' True when the X sub axis is the longer one; the X/Y properties use it to map the
            ''' minor and major values onto the axes.
            ''' </summary>
            Private _isHorizontal As Boolean
            Private _minorSubAxis As Double
            Private _majorSubAxis As Double
            Private _xSubAxis As Double
            Private _ySubAxis As Double
            Private _minorRadius As Double
            Private _majorRadius As Double
            ''' <summary>
            ''' Angle in radians that goes with the major radius; MinorAngle is derived from it.
            ''' </summary>
            Private _majorAngle As Double
            Private _isValid As Boolean
            ''' <summary>
            ''' Cache for ArcDifference; PointD.Empty means not yet computed, and ClearOutput resets
            ''' it.
            ''' </summary>
            Private _arcDifference As PointD = PointD.Empty

            Public ReadOnly Property MinorRadius() As Double
                Get
                    Return _minorRadius
                End Get
            End Property

            ''' <summary>
            ''' The arc that meets the X axis: the minor radius when X is the long side, otherwise
            ''' the major radius. YAxisRadius returns the opposite one.
            ''' </summary>
            Public ReadOnly Property XAxisRadius() As Double
                Get
                    If _isHorizontal Then
                        Return _minorRadius
                    Else
                        Return _majorRadius
                    End If
                End Get
            End Property

            Public ReadOnly Property MajorRadius() As Double
                Get
                    Return _majorRadius
                End Get
            End Property

            Public ReadOnly Property YAxisRadius() As Double
                Get
                    If _isHorizontal Then
                        Return _majorRadius
                    Else
                        Return _minorRadius
                    End If
                End Get
            End Property

            ''' <summary>
            ''' The two arc angles add up to a quarter turn; -1 is returned while the major angle is
            ''' not a finite positive number.
            ''' </summary>
            Public ReadOnly Property MinorAngle() As Double
                Get
                    If IsFinitePositiveNumber(_majorAngle) Then
                        Return (PI / 2.0) - _majorAngle
                    Else
                        Return -1
                    End If
                End Get
            End Property

            Public ReadOnly Property XAxisAngle() As Double
                Get
                    If _isHorizontal Then
                        Return MinorAngle
                    Else
                        Return _majorAngle
                    End If
                End Get
            End Property

            Public ReadOnly Property MajorAngle() As Double
                Get
                    Return _majorAngle
                End Get
            End Property

            Public ReadOnly Property YAxisAngle() As Double
                Get
                    If _isHorizontal Then
                        Return _majorAngle
                    Else
                        Return MinorAngle
                    End If
                End Get
            End Property

            Public ReadOnly Property IsValid() As Boolean
                Get
                    Return _isValid
                End Get
            End Property

            Public ReadOnly Property SubXAxis() As Double
                Get
                    Return _xSubAxis
                End Get
            End Property

            Public ReadOnly Property SubYAxis() As Double
                Get
                    Return _ySubAxis
                End Get
            End Property

            Public ReadOnly Property SubMajorAxis() As Double
                Get
                    If _isHorizontal Then
                        Return _xSubAxis
                    Else
                        Return _ySubAxis
                    End If
                End Get
            End Property

            Public ReadOnly Property SubMinorAxis() As Double
                Get
                    If _isHorizontal Then
                        Return _ySubAxis
                    Else
                        Return _xSubAxis
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Horizontal distance from the centre at which the curve switches from the Y-axis arc
            ''' to the X-axis arc; CalculateRise and CalculateAngle branch on it. It reduces to
            ''' Cos(XAxisAngle) * YAxisRadius, about 9.32 for sub axes 10 and 5 with a minor radius
            ''' of 2.
            ''' </summary>
            Public ReadOnly Property SubYAxisYArcDistance() As Double
                Get
                    Return (SubXAxis - ArcDifference.X)
                End Get
            End Property

            Public ReadOnly Property ArcDifference() As PointD
                Get
                    ' Computed on first read and cached; ClearOutput empties it so a recalculation
                    ' is picked up. A computed value that happens to equal PointD.Empty is
                    ' recomputed on each read.
                    If _arcDifference.IsEmpty Then
                        _arcDifference.X = _
                            SubXAxis - Cos(XAxisAngle) * YAxisRadius
                        _arcDifference.Y = _
                            SubYAxis - Sin(XAxisAngle) * XAxisRadius
                    End If

                    Return _arcDifference
                End Get
            End Property

            ''' <summary>
            ''' A zero arc radius, the default, makes Initialize take the default-radii path.
            ''' </summary>
            Public Sub New(ByVal subWidthAxis As Double, _
                           ByVal subHeightAxis As Double, _
                           Optional ByVal xAxisArcRadius As Double = 0.0, _
                           Optional ByVal useDefaultRadiiIfInvalid As Boolean = False)

                Initialize(subWidthAxis, _
                           subHeightAxis, _
                           xAxisArcRadius, _
                           useDefaultRadiiIfInvalid)
            End Sub

            Public Sub New(ByVal xAxisRad As RadiusComponent, _
                           ByVal yAxisRad As RadiusComponent)

                ' Derives the sub axes from the two arc centres: width is the horizontal gap
                ' between the centres plus the X-axis arc radius, height is the Y-axis arc radius
                ' plus the Y offset between the centres. Default radii are never used, so an
                ' inconsistent pair leaves the object invalid.
                Dim SubWidthAxis As Double = Abs(yAxisRad.CenterPoint.X - xAxisRad.CenterPoint.X) + xAxisRad.Radius
                Dim SubHeightAxis As Double = yAxisRad.Radius - xAxisRad.CenterPoint.Y + yAxisRad.CenterPoint.Y

                Initialize(SubWidthAxis, _
                           SubHeightAxis, _
                           xAxisRad.Radius, _
                           False)
            End Sub

            ''' <summary>
            ''' Order matters: ClearOutput first so stale values never survive, then one Calculate
            ''' method, then the optional default fallback, which runs only if the first attempt
            ''' left IsValid False. Equal or non-positive sub axes leave the object invalid and the
            ''' sub-axis fields unchanged.
            ''' </summary>
            Private Sub Initialize(ByVal subWidthAxis As Double, _
                                   ByVal subHeightAxis As Double, _
                                   Optional ByVal xAxisArcRadius As Double = 0.0, _
                                   Optional ByVal useDefaultRadiiIfInvalid As Boolean = False)

                'Clear any previous output
                ClearOutput()

                'If the sub axes are valid and not circular
                If IsFinitePositiveNumber(subWidthAxis) AndAlso _
                   IsFinitePositiveNumber(subHeightAxis) AndAlso _
                   Abs(subHeightAxis - subWidthAxis) > 0.001 Then

                    'Determine the major and minor sub axis values
                    'all other calculations assume a horizontally
                    'oriented elliptical portion (sub width > 
                    'sub height)
                    If subWidthAxis > subHeightAxis Then
                        _isHorizontal = True
                        _majorSubAxis = subWidthAxis
                        _minorSubAxis = subHeightAxis
                    Else
                        _isHorizontal = False
                        _majorSubAxis = subHeightAxis
                        _minorSubAxis = subWidthAxis
                    End If

                    _xSubAxis = subWidthAxis
                    _ySubAxis = subHeightAxis

                    'If there is a valid radius
                    If xAxisArcRadius = 0.0 Then
                        ' No radius given: skip the direct calculation and force the default-radii
                        ' path below.
                        useDefaultRadiiIfInvalid = True
                    ElseIf _isHorizontal Then
                        ' When X is the long side, the arc meeting the X axis is the minor arc, so
                        ' the given radius is the minor radius; otherwise it is taken as the major
                        ' radius.
                        _minorRadius = xAxisArcRadius
                        CalculateUsingMinorRadius()
                    Else
                        _majorRadius = xAxisArcRadius
                        CalculateUsingMajorRadius()
                    End If

                    ' Defaults replace a result only when requested or when no radius was given,
                    ' and only if the given radius produced no valid solution.
                    If useDefaultRadiiIfInvalid AndAlso _
                        Not IsValid Then
                        CalculateUsingDefaultRadii()
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Given the minor radius r, major sub axis a and minor sub axis b, the major angle is
            ''' 2 * Atan((b - r) / (a - r)) and the major radius is (a - r) / Sin(angle) + r. For a
            ''' = 10, b = 5, r = 2 that is 2 * Atan(0.375), about 0.718 radian, Sin about 0.658, and
            ''' a major radius of about 14.17. The radius must be positive and smaller than b.
            ''' </summary>
            Private Sub CalculateUsingMinorRadius()

                'Still needed is the minor and major angle
                If (Not IsFinitePositiveNumber(_minorRadius)) OrElse _
                    _minorRadius >= _minorSubAxis Then

                    ClearOutput()
                Else
                    'The X sub axis should equal the major radius + 
                    'the major radius * cos(major angle)
                    Dim XAxisCalc As Double = _majorSubAxis - _minorRadius

                    'The Y sub axis should equal the major radius *
                    'sin(major angle - the minor radius)
                    Dim YAxisCalc As Double = _minorSubAxis - _minorRadius

                    'The angle is solved by sin(angle) = yaxiscalc / xaxiscalc
                    _majorAngle = Atan(YAxisCalc / XAxisCalc) * 2.0

                    ' The result is kept only if CalculateValidity accepts it, which also requires
                    ' the major radius to exceed both the minor radius and the minor sub axis.
                    _majorRadius = XAxisCalc / Sin(_majorAngle) + _minorRadius

                    CalculateValidity()
                End If
            End Sub

            Private Sub CalculateUsingMajorRadius()

                ' The major radius must exceed the minor sub axis; otherwise output is cleared.
                If (Not IsFinitePositiveNumber(_majorRadius)) OrElse _
                    _majorRadius <= _minorSubAxis Then

                    ClearOutput()
                Else
                    ' Solves for the minor radius from the major radius R: (2Rb - b² - a²) / (2R -
                    ' 2a). With a = 10, b = 5, R = 14.17 this gives about 2, the inverse of the
                    ' minor-radius case. R equal to a makes the divisor 0 and the result infinite,
                    ' which CalculateValidity rejects.
                    _minorRadius = (2.0 * _majorRadius * _minorSubAxis - Pow(_minorSubAxis, 2.0) - Pow(_majorSubAxis, 2.0)) / _
                            (-2.0 * _majorSubAxis + 2.0 * _majorRadius)

                    'Calculate the angle
                    Dim XAxisCalc As Double = _majorSubAxis - _minorRadius

                    'The Y sub axis should equal the major radius *
                    'sin(major angle - the minor radius)
                    Dim YAxisCalc As Double = _minorSubAxis - _minorRadius

                    'The angle is solved by sin(angle) = yaxiscalc / xaxiscalc
                    _majorAngle = Atan(YAxisCalc / XAxisCalc) * 2.0

                    CalculateValidity()
                End If
            End Sub

            ''' <summary>
            ''' Chooses radii with no radius given. With a = 10 and b = 5 the major angle is
            ''' Atan(0.5), about 0.464 radian; the diagonal is about 11.18, the difference 5, the
            ''' intermediate value (11.18 - 5) / 2 about 3.09; the minor radius is 3.09 /
            ''' Cos(angle), about 3.45, and the major radius (3.09 + 5) / Sin(angle), about 18.09.
            ''' </summary>
            Private Sub CalculateUsingDefaultRadii()

                'Get the angle
                _majorAngle = Atan(_minorSubAxis / _majorSubAxis)

                'The X sub axis should equal the minor radius +
                'minor radius * cos(2 * major angle)
                Dim CombinedRadii As Double = Sqrt(Pow(_minorSubAxis, 2.0) + Pow(_majorSubAxis, 2.0))
                Dim DifferenceInRadii As Double = _majorSubAxis - _minorSubAxis
                Dim MinorRadius As Double = (CombinedRadii - DifferenceInRadii) / 2.0

                'The major radius = sub y * (minor radius * cos(major angle) +
                'minor radius) / sin(major angle)
                _minorRadius = MinorRadius / Cos(_majorAngle)
                _majorRadius = (MinorRadius + DifferenceInRadii) / Sin(_majorAngle)

                CalculateValidity()

            End Sub

            Private Shared Function IsFinitePositiveNumber(ByVal val As Double) As Boolean
                ' Rejects zero, negatives, NaN and both infinities; NaN already fails val > 0.
                If Not (val > 0) OrElse [Double].IsNaN(val) OrElse [Double].IsInfinity(val) Then
                    Return False
                Else
                    Return True
                End If
            End Function

            Private Function CheckValidity() As Boolean
                ' A solution is kept only when both radii and the major angle are finite and
                ' positive, the minor radius is below both the major radius and the minor sub
                ' axis, and the major radius is above the minor sub axis.
                If (Not IsFinitePositiveNumber(_majorRadius)) OrElse _
                    (Not IsFinitePositiveNumber(_minorRadius)) OrElse _
                    (Not IsFinitePositiveNumber(_majorAngle)) OrElse _
                    _minorRadius >= _majorRadius OrElse _
                    _minorRadius >= _minorSubAxis OrElse _
                    _majorRadius <= _minorSubAxis Then

                    Return False
                End If

                Return True
            End Function

            ''' <summary>
            ''' -1 is the sentinel for every computed value; the sub-axis fields are left as they
            ''' are.
            ''' </summary>
            Private Sub ClearOutput()
                _isValid = False
                _minorRadius = -1.0
                _majorRadius = -1.0
                _majorAngle = -1.0
                _arcDifference = PointD.Empty
            End Sub

            Private Sub CalculateValidity()
                If CheckValidity() Then
                    _isValid = True
                Else
                    ClearOutput()
                End If
            End Sub

            ''' <summary>
            ''' Maps a drawing's shape to the X sub-axis length; -1 means no parameters, an unlisted
            ''' shape or an unlisted facing. Full ellipses use half the width, the quarter shapes
            ''' the whole width.
            ''' </summary>
            Public Shared Function GetSubXAxisLength(ByVal adp As AAdvacnedDrawingParametric, Optional ByVal subYAxis As Double = 0.0) As Double
                If adp Is Nothing Then Return -1

                Select Case adp.Shape
                    Case ExtendedShapes.Ellipse, _
                            ExtendedShapes.ArchOutEllipseIn, _
                            ExtendedShapes.EllipticalEyebrowOutEllipseIn, _
                            ExtendedShapes.ExtendedEllipse
                        Return adp.Width / 2

                    Case ExtendedShapes.ExtendedQuarterEllipse
                        Return adp.Width

                    Case ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow, _
                            ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn
                        ' For the eyebrow shapes the length is measured against StartX: XAxis -
                        ' StartX when facing right or up, StartX - XAxis + Width when facing left
                        ' or down.
                        Select Case adp.Facing
                            Case FacingTypes.RightOrUp
                                Return adp.XAxis - adp.StartX
                            Case FacingTypes.LeftOrDown
                                Return adp.StartX - adp.XAxis + adp.Width
                        End Select

                    Case ExtendedShapes.QuarterArchOutQuarterEllipseIn, _
                            ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn
                        Return adp.Width
                End Select

                Return -1
            End Function

            ''' <summary>
            ''' Y counterpart of GetSubXAxisLength with the same -1 convention. A plain Ellipse
            ''' returns the full height, and the In/Out shapes subtract the face dimension.
            ''' </summary>
            Public Shared Function GetSubYAxisLength(ByVal adp As AAdvacnedDrawingParametric) As Double
                If adp Is Nothing Then Return -1

                Select Case adp.Shape
                    Case ExtendedShapes.Ellipse
                        Return adp.Height

                    Case ExtendedShapes.ExtendedEllipse, _
                            ExtendedShapes.ExtendedQuarterEllipse
                        ' Only a positive short side smaller than the height yields a length;
                        ' otherwise the case falls through to -1.
                        If adp.ShortSide > 0 AndAlso adp.Height > adp.ShortSide Then
                            Return adp.Height - adp.ShortSide
                        End If

                    Case ExtendedShapes.ArchOutEllipseIn, _
                            ExtendedShapes.EllipticalEyebrowOutEllipseIn
                        Return adp.Height - adp.FaceDimension

                    Case ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow
                        Return adp.MajorRadius + adp.YAxis - adp.StartY - adp.ShortSide

                    Case ExtendedShapes.QuarterArchOutQuarterEllipseIn, _
                            ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn
                        Return adp.Height - adp.FaceDimension
                End Select

                Return -1
            End Function

            ''' <summary>
            ''' True for the listed ellipse-based shapes; every other shape returns False.
            ''' </summary>
            Public Shared Function MajorAndMinorRadiusIsFixedLocation(ByVal shape As ExtendedShapes) As Boolean
                Select Case shape
                    Case ExtendedShapes.Ellipse, _
                            ExtendedShapes.ExtendedEllipse, _
                            ExtendedShapes.ExtendedQuarterEllipse, _
                            ExtendedShapes.QuarterEllipse, _
                            ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow, _
                            ExtendedShapes.ArchOutEllipseIn, _
                            ExtendedShapes.EllipticalEyebrowOutEllipseIn, _
                            ExtendedShapes.QuarterArchOutQuarterEllipseIn, _
                            ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn, _
                            ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn, _
                            ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn

                        Return True
                    Case Else
                        Return False
                End Select
            End Function

            ''' <summary>
            ''' Picks radius components out of the drawing's component list by shape and facing.
            ''' Indices are fixed per shape, each guarded by a count check, and TryCast yields
            ''' Nothing for an entry that is not a RadiusComponent. adp must not be Nothing, since
            ''' its components are read without a check.
            ''' </summary>
            Public Shared Function GetXYEllipseRadiiComponents _
                (ByVal adp As AAdvacnedDrawingParametric) As System.Tuple(Of RadiusComponent, RadiusComponent, RadiusComponent, RadiusComponent)

                Dim xAxisRadComp As RadiusComponent = Nothing
                Dim yAxisRadComp As RadiusComponent = Nothing
                Dim xEyebrowRadComp As RadiusComponent = Nothing
                Dim yEyebrowRadComp As RadiusComponent = Nothing

                ' An empty list, an unlisted shape or facing, or too few components leaves all
                ' four entries Nothing; EllipticalEyebrowOutEllipseIn and ArchOutEllipseIn also
                ' return all Nothing.
                If adp.Components.Count > 0 Then
                    Select Case adp.Shape
                        Case ExtendedShapes.Ellipse
                            If adp.Components.Count > 1 Then
                                xAxisRadComp = TryCast(adp.Components(0), RadiusComponent)
                                yAxisRadComp = TryCast(adp.Components(1), RadiusComponent)
                            End If
                        Case ExtendedShapes.QuarterEllipse
                            Select Case adp.Facing
                                Case FacingTypes.RightOrUp
                                    If adp.Components.Count > 1 Then
                                        xAxisRadComp = TryCast(adp.Components(0), RadiusComponent)
                                        yAxisRadComp = TryCast(adp.Components(1), RadiusComponent)
                                    End If
                                Case FacingTypes.LeftOrDown
                                    ' Facing left or down swaps the roles: index 2 is the X-axis
                                    ' arc and index 1 the Y-axis arc, mirroring the right-or-up
                                    ' case.
                                    If adp.Components.Count > 2 Then
                                        xAxisRadComp = TryCast(adp.Components(2), RadiusComponent)
                                        yAxisRadComp = TryCast(adp.Components(1), RadiusComponent)
                                    End If
                            End Select
                        Case ExtendedShapes.ExtendedEllipse
                            If adp.Components.Count > 2 Then
                                xAxisRadComp = TryCast(adp.Components(1), RadiusComponent)
                                yAxisRadComp = TryCast(adp.Components(2), RadiusComponent)
                            End If
                        Case ExtendedShapes.ExtendedQuarterEllipse, _
                                ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow
                            Select Case adp.Facing
                                Case FacingTypes.RightOrUp
                                    If adp.Components.Count > 2 Then
                                        xAxisRadComp = TryCast(adp.Components(1), RadiusComponent)
                                        yAxisRadComp = TryCast(adp.Components(2), RadiusComponent)
                                    End If
                                Case FacingTypes.LeftOrDown
                                    If adp.Components.Count > 2 Then
                                        xAxisRadComp = TryCast(adp.Components(2), RadiusComponent)
                                        yAxisRadComp = TryCast(adp.Components(1), RadiusComponent)
                                    End If
                            End Select
                        Case ExtendedShapes.EllipticalEyebrowOutEllipseIn, _
                                ExtendedShapes.ArchOutEllipseIn

                            'Do Nothing
                        Case ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn
                            ' Needs at least six components; indices 1 and 2 hold the main arcs
                            ' and 4 and 5 the eyebrow arcs, with X and Y swapped when facing left
                            ' or down.
                            If adp.Components.Count > 5 Then
                                Select Case adp.Facing
                                    Case FacingTypes.RightOrUp
                                        xAxisRadComp = _
                                            TryCast(adp.Components(1), RadiusComponent)
                                        yAxisRadComp = _
                                            TryCast(adp.Components(2), RadiusComponent)

                                        xEyebrowRadComp = _
                                            TryCast(adp.Components(4), RadiusComponent)
                                        yEyebrowRadComp = _
                                            TryCast(adp.Components(5), RadiusComponent)
                                    Case FacingTypes.LeftOrDown
                                        yAxisRadComp = _
                                            TryCast(adp.Components(1), RadiusComponent)
                                        xAxisRadComp = _
                                            TryCast(adp.Components(2), RadiusComponent)

                                        yEyebrowRadComp = _
                                            TryCast(adp.Components(4), RadiusComponent)
                                        xEyebrowRadComp = _
                                            TryCast(adp.Components(5), RadiusComponent)
                                End Select
                            End If
                        Case ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn
                            ' Only the Y-axis arc is read, from index 1; xAxisRadComp stays
                            ' Nothing for this shape.
                            If adp.Components.Count > 4 Then
                                yAxisRadComp = _
                                        TryCast(adp.Components(1), RadiusComponent)

                                Select Case adp.Facing
                                    Case FacingTypes.RightOrUp
                                        xEyebrowRadComp = _
                                            TryCast(adp.Components(3), RadiusComponent)
                                        yEyebrowRadComp = _
                                            TryCast(adp.Components(4), RadiusComponent)
                                    Case FacingTypes.LeftOrDown
                                        yEyebrowRadComp = _
                                            TryCast(adp.Components(3), RadiusComponent)
                                        xEyebrowRadComp = _
                                            TryCast(adp.Components(4), RadiusComponent)
                                End Select
                            End If
                    End Select
                End If

                ' Tuple order is X arc, Y arc, Y eyebrow arc, X eyebrow arc: Item3 is the Y
                ' eyebrow and Item4 the X eyebrow, not the order in which the variables are
                ' declared.
                Return New System.Tuple(Of RadiusComponent, RadiusComponent, RadiusComponent, RadiusComponent) _
                    (xAxisRadComp, yAxisRadComp, yEyebrowRadComp, xEyebrowRadComp)
            End Function

            ''' <summary>
            ''' Input measured from the xaxis, output measured from the yaxis.
            ''' </summary>
            Public Function CalculateRise(ByVal distanceFromCenter As Double) As Double
                ' The sign of the distance is dropped, so both sides of the centre give the same
                ' rise. Zero returns the Y sub-axis, and a distance within 0.001 of the X
                ' sub-axis returns 0. Anything beyond the X sub-axis, or NaN or infinite, returns
                ' -1.
                distanceFromCenter = Abs(distanceFromCenter)

                If GeneralMath.EqualWithinTolerance(distanceFromCenter, 0.0, 0.001) Then
                    Return _ySubAxis
                ElseIf Not IsFinitePositiveNumber(distanceFromCenter) Then
                    Return -1
                ElseIf GeneralMath.EqualWithinTolerance(distanceFromCenter, _
                                                         _xSubAxis, _
                                                         0.001) Then
                    Return 0
                ElseIf distanceFromCenter > _xSubAxis Then
                    Return -1
                ElseIf distanceFromCenter > SubYAxisYArcDistance Then
                    ' Rise on the X-axis arc. With sub axes 10 and 5, minor radius 2 and a switch
                    ' distance of about 9.32, a distance of 9.5 gives an offset of 9.5 - 10 + 2 =
                    ' 1.5 and a rise of Sqrt(4 - 2.25), about 1.32.
                    Return SolvePythagorian(Double.Epsilon, _
                                            distanceFromCenter - _xSubAxis + XAxisRadius, _
                                            XAxisRadius)
                Else
                    ' Rise on the Y-axis arc, shifted so a distance of 0 would give the Y sub
                    ' axis. With a major radius of about 14.17 and a Y sub axis of 5, a distance
                    ' of 9 gives Sqrt(200.8 - 81) - 14.17 + 5, about 1.78.
                    Return SolvePythagorian(Double.Epsilon, _
                                            distanceFromCenter, _
                                            YAxisRadius) - YAxisRadius + _ySubAxis
                End If
            End Function

            ''' <summary>
            ''' Returns the angle in radians at the centre of the arc covering the distance, between
            ''' the X direction and the radius to the curve, tagged minor or major. The distance is
            ''' used as given, without the absolute value or range checks of CalculateRise, so a
            ''' value outside the arc makes Acos return NaN.
            ''' </summary>
            Public Function CalculateAngle(ByVal distanceFromCenter As Double) As System.Tuple(Of ExtendedMeasurementTypes, Double)
                Dim angle As Double

                ' Same switch as CalculateRise. On the X-axis arc the offset from its centre is
                ' radius - (X sub axis - distance): distance 9.5 with radius 2 and X sub axis 10
                ' gives 1.5 / 2 = 0.75, an angle of about 0.723 radian, tagged MinorAngle when
                ' horizontal.
                If distanceFromCenter > SubYAxisYArcDistance Then
                    angle = Acos((XAxisRadius - (_xSubAxis - distanceFromCenter)) / XAxisRadius)

                    If _isHorizontal Then
                        Return New System.Tuple(Of ExtendedMeasurementTypes, Double)(ExtendedMeasurementTypes.MinorAngle, angle)
                    Else
                        Return New System.Tuple(Of ExtendedMeasurementTypes, Double)(ExtendedMeasurementTypes.MajorAngle, angle)
                    End If
                Else
                    ' The Y-axis arc is centred at X = 0, so the offset is the distance itself;
                    ' that arc is the major one when horizontal.
                    angle = Acos(distanceFromCenter / YAxisRadius)

                    If _isHorizontal Then
                        Return New System.Tuple(Of ExtendedMeasurementTypes, Double)(ExtendedMeasurementTypes.MajorAngle, angle)
                    Else
                        Return New System.Tuple(Of ExtendedMeasurementTypes, Double)(ExtendedMeasurementTypes.MinorAngle, angle)
                    End If
                End If
            End Function
        End Class

    End Class

    Partial Public Class StatusReportingHelpers

        Public Shared Function GenerateAttributeLookupReport(ByVal SourceGroupID As Integer, ByVal AttributeOne As String, ByVal AttributeTwo As String, ByVal AttributeThree As String) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateDetailedWindowsetTemplateInformation(ByVal SourceWindowset As WindowLibrary.AWindowset) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateDetailedWindowTemplateInformation(ByVal SourceWindow As WindowLibrary.AWindow) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateDetailedAnswerReport(ByVal SourceAnswer As WindowLibrary.Answer) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function


        Public Shared Function GenerateDetailedQuestionReport(ByVal SourceQuestion As WindowLibrary.Question) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateDetailedDimensionReport(ByVal SourceDimension As WindowLibrary.Dimension) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateDetailedMullReport(ByVal SourceMull As WindowLibrary.Mull) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateDetailedTemplateReport(ByVal Templates As WindowLibrary.WindowTemplateCombo) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateDetailedBayPropertiesReport(ByVal SourceBayProperties As BayCalculationProperties) As String
            Dim ReportString As String = ""


            Return ReportString
        End Function

        Public Shared Function GenerateDetailedBowPropertiesReport(ByVal SourceBowProperties As BowCalculationProperties) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateSimpleWindowTypeReport(ByVal SourceWindow As WindowLibrary.AWindow) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

        Public Shared Function GenerateQuestionChangeReport(ByVal NewQuestion As WindowLibrary.Question, _
                                                            ByVal OldQuestion As WindowLibrary.Question) As String
            Dim ReportString As String = ""

            Return ReportString
        End Function

    End Class

End Class
