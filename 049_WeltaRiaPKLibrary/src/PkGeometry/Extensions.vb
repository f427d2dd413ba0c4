Option Explicit On
Option Strict On

Imports WeltaRia.PKLibrary.ClipperLib
Imports WeltaRia.PKLibrary.PkGeometry
Imports System.Drawing
Imports System.Runtime.CompilerServices

Namespace PkGeometry

    ''' <summary>
    ''' This class contains the extensions methods.
    ''' </summary>
    Public Module Extensions

#Region " ClipperLib.IntPoint "

        ''' <summary>
        ''' Gets the distance between two IntPoints.
        ''' </summary>
        ''' <param name="p1">The first IntPoint.</param>
        ''' <param name="p2">The second IntPoint.</param>
        ''' <returns>Returns the distance between two IntPoints.</returns>
        <Extension()> _
        Public Function DistanceTo(ByVal p1 As IntPoint, ByVal p2 As IntPoint) As Double

            ' The subtraction happens in IntPoint's integer type before conversion. The result is
            ' in scaled units and is not divided by any scale.
            Dim dx As Double = CType(p1.X - p2.X, Double)
            Dim dy As Double = CType(p1.Y - p2.Y, Double)
            Return Math.Sqrt(dx * dx + dy * dy)

        End Function

        ''' <summary>
        ''' Gets point with the given distance and direction.
        ''' </summary>
        ''' <param name="source">The starting point.</param>
        ''' <param name="distance">The distance.</param>
        ''' <param name="direction">The direction in radians.</param>
        ''' <returns>The new point.</returns>
        <Extension()> _
        Public Function GetPoint(ByVal source As IntPoint, ByVal distance As Double, _
                                 ByVal direction As Double) As IntPoint

            ' The result is rounded to the integer grid, so a point moved out and back can land up
            ' to half a unit off on each axis.
            Return New IntPoint( _
                 Clipper.Round(CType(source.X, Double) + (Math.Cos(direction) * distance)), _
                 Clipper.Round(CType(source.Y, Double) + (Math.Sin(direction) * distance)))

        End Function

        ''' <summary>
        ''' Converts a point with a given scale to single precision value (PointF).
        ''' </summary>
        ''' <param name="source">The IntPoint to convert.</param>
        ''' <param name="scale">The scale.</param>
        ''' <returns>Returns the converted point.</returns>
        <Extension()> _
        Public Function ToPointF(ByVal source As IntPoint, ByVal scale As UInt32) As PointF

            ' A zero scale throws ParadigmClipperException (PositiveScale) before the division.
            ' For example, (1500, -250) at scale 1000 gives (1.5, -0.25).
            ParadigmClipperError.ValidateScale(scale)

            Return New PointF( _
                        CType(CType(source.X, Double) / scale, Single), _
                        CType(CType(source.Y, Double) / scale, Single))

        End Function

        ''' <summary>
        ''' Gets the direction of the line between two points, counter clockwise.
        ''' </summary>
        ''' <param name="pt1">The first point.</param>
        ''' <param name="pt2">The last point.</param>
        ''' <returns>Returns an angle.</returns>
        <Extension()> _
        Public Function DirectionTo(ByVal pt1 As IntPoint, ByVal pt2 As IntPoint) As Angle
            ' The angle is measured from +X toward +Y. Atan2 can return a negative value, which
            ' GetAbsolute lifts into the positive range. For example, (0, 0) to (0, -5) gives
            ' 3π/2, and identical points give 0.
            Return New Angle(Angle.GetAbsolute(Math.Atan2(CType(pt2.Y - pt1.Y, Double), CType(pt2.X - pt1.X, Double))), Angle.InRadians)
        End Function

        ''' <summary>
        ''' Indicates if the two given points are within the given tolerance of each other.
        ''' </summary>
        ''' <param name="pt1">The first point to test</param>
        ''' <param name="pt2">The second point to test</param>
        ''' <param name="delta">The tolerance delta distance</param>
        ''' <returns>Returns True if the two points are within the given 
        ''' point tolerance, Else False.</returns>
        ''' <remarks></remarks>
        <Extension()> _
        Public Function CloseTo(ByVal pt1 As IntPoint, ByVal pt2 As IntPoint, _
          Optional ByVal delta As Double = 1.415) _
          As Boolean

            ' An exact match skips the square root. The default 1.415 is just above √2 ≈ 1.4142,
            ' so points one unit apart on both axes count as close, while (0, 0) and (2, 0) do
            ' not.
            If pt1 = pt2 Then Return True
            Return pt1.DistanceTo(pt2) <= delta

        End Function

        ''' <summary>
        ''' Indicates if the two given points are within the given tolerance of each other 
        ''' based on the given scale data.
        ''' </summary>
        ''' <param name="pt1">The first point to test</param>
        ''' <param name="pt2">The second point to test</param>
        ''' <param name="scaleData">The scale data containing the tolerance information.</param>
        ''' <returns>Returns True if the two points are within the given 
        ''' point tolerance, Else False.</returns>
        <Extension()> _
        Public Function CloseTo(ByVal pt1 As IntPoint, ByVal pt2 As IntPoint, _
          ByVal scaleData As IClipperScale) As Boolean

            If (pt1 = pt2) Then Return True

            ' Squared lengths are compared, so no square root is needed and PointToleranceSquared
            ' must already be squared in scaled units. With 4 there, an offset of (1, 1) gives 2
            ' and is close, while (2, 1) gives 5 and is not.
            Dim deltaX As Long = pt1.X - pt2.X
            Dim deltaY As Long = pt1.Y - pt2.Y

            Return deltaX * deltaX + deltaY * deltaY <= scaleData.PointToleranceSquared

        End Function

#End Region

#Region " WeltaRia.PKLibrary.PkGeometry.PointD "

        ''' <summary>
        ''' Converts a point with a given scale to a double precision point (PointD).
        ''' </summary>
        ''' <param name="source">The IntPoint to convert.</param>
        ''' <param name="scale">The scale.</param>
        ''' <returns>Returns the converted point.</returns>
        <Extension()> _
        Public Function ToPointD(ByVal source As IntPoint, ByVal scale As UInt32) As PointD
            ' This uses the same scale check and scaling as ToPointF but keeps Double precision.
            ParadigmClipperError.ValidateScale(scale)
            Return New PointD(CType(source.X, Double) / scale, CType(source.Y, Double) / scale)
        End Function

#End Region

#Region " Single Precision Points "

#Region " PointF (System.Drawing) "

        ''' <summary>
        ''' Gets the distance between two system points (points).
        ''' </summary>
        ''' <param name="p1">The first point.</param>
        ''' <param name="p2">The second point.</param>
        ''' <returns>Returns the distance between two System points 
        ''' (points).</returns>
        <Extension()> _
        Public Function DistanceTo(ByVal p1 As System.Drawing.PointF, ByVal p2 As _
            System.Drawing.PointF) As Single
            ' Values are widened before subtracting so the difference is not rounded to Single;
            ' only the final length is narrowed.
            Dim dx As Double = CType(p1.X, Double) - CType(p2.X, Double)
            Dim dy As Double = CType(p1.Y, Double) - CType(p2.Y, Double)
            Return CType(Math.Sqrt(dx * dx + dy * dy), Single)
        End Function

        ''' <summary>
        ''' Gets the direction of the line between two points, counter clockwise.
        ''' </summary>
        ''' <param name="pt1">The first point.</param>
        ''' <param name="pt2">The last point.</param>
        ''' <returns>Returns an angle.</returns>
        <Extension()> _
        Public Function DirectionTo(ByVal pt1 As System.Drawing.PointF, _
            ByVal pt2 As System.Drawing.PointF) As Angle
            Return New Angle(Angle.GetAbsolute(Math.Atan2( _
               CType(pt2.Y - pt1.Y, Double), CType(pt2.X - pt1.X, Double))), Angle.InRadians)
        End Function

        ''' <summary>
        ''' Indicates if the two given points are within the given tolerance of each other.
        ''' </summary>
        ''' <param name="pt1">The first point to test</param>
        ''' <param name="pt2">The second point to test</param>
        ''' <param name="delta">The tolerance delta distance</param>
        ''' <returns>Returns True if the two points are within the given 
        ''' point tolerance, Else False.</returns>
        ''' <remarks></remarks>
        <Extension()> _
        Public Function CloseTo(ByVal pt1 As System.Drawing.PointF, _
            ByVal pt2 As System.Drawing.PointF, _
            Optional ByVal delta As Double = 0.001) As Boolean
            ' The test is inclusive, so a distance equal to delta counts as close. The default
            ' 0.001 is in the points' own units.
            Return pt1.DistanceTo(pt2) <= delta
        End Function

        ''' <summary>
        ''' Gets point with the given distance and direction.
        ''' </summary>
        ''' <param name="source">The starting point.</param>
        ''' <param name="distance">The distance.</param>
        ''' <param name="direction">The direction in radians.</param>
        ''' <returns>The new point.</returns>
        <Extension()> _
        Public Function GetPoint(ByVal source As System.Drawing.PointF, _
            ByVal distance As Single, ByVal direction As Double) As System.Drawing.PointF
            ' The position is computed in Double and narrowed to Single once at the end.
            Return New PointF( _
               CType(CType(source.X, Double) + (Math.Cos(direction) * CType(distance, Double)), Single), _
               CType(CType(source.Y, Double) + (Math.Sin(direction) * CType(distance, Double)), Single))
        End Function

        ''' <summary>
        ''' Converts a given point to IntPoint, using the given scale.
        ''' </summary>
        ''' <param name="source">The point to convert.</param>
        ''' <param name="scale">The scale.</param>
        ''' <returns>Returns the converted point.</returns>
        <Extension()> _
        Public Function ToPointInt(ByVal source As System.Drawing.PointF, ByVal scale As UInt32) As IntPoint

            ' CType from Double to Long rounds half to even rather than truncating: X = 1.25 at
            ' scale 2 gives 2.5, which is stored as 2. Single input carries only about seven
            ' significant digits into the product.
            ParadigmClipperError.ValidateScale(scale)

            Return New IntPoint( _
                        CType(CType(source.X, Double) * scale, Long), _
                        CType(CType(source.Y, Double) * scale, Long))

        End Function

#End Region

#Region " Point "

        ''' <summary>
        ''' Gets the distance between two points.
        ''' </summary>
        ''' <param name="p1">The first point.</param>
        ''' <param name="p2">The second point.</param>
        ''' <returns>Returns the distance between two points.</returns>
        <Extension()> _
        Public Function DistanceTo(ByVal p1 As Point, ByVal p2 As Point) As Single
            Dim dx As Double = CType(p1.X, Double) - CType(p2.X, Double)
            Dim dy As Double = CType(p1.Y, Double) - CType(p2.Y, Double)
            Return CType(Math.Sqrt(dx * dx + dy * dy), Single)
        End Function

        ''' <summary>
        ''' Gets the direction of the line between two points, counter clockwise.
        ''' </summary>
        ''' <param name="pt1">The first point.</param>
        ''' <param name="pt2">The last point.</param>
        ''' <returns>Returns an angle.</returns>
        <Extension()> _
        Public Function DirectionTo(ByVal pt1 As Point, ByVal pt2 As Point) As Angle
            Return New Angle(Angle.GetAbsolute(Math.Atan2( _
               CType(pt2.Y - pt1.Y, Double), CType(pt2.X - pt1.X, Double))), Angle.InRadians)
        End Function

        ''' <summary>
        ''' Indicates if the two given points are within the given tolerance of each other.
        ''' </summary>
        ''' <param name="pt1">The first point to test</param>
        ''' <param name="pt2">The second point to test</param>
        ''' <param name="delta">The tolerance delta distance</param>
        ''' <returns>Returns True if the two points are within the given 
        ''' point tolerance, Else False.</returns>
        ''' <remarks></remarks>
        <Extension()> _
        Public Function CloseTo(ByVal pt1 As Point, ByVal pt2 As Point, _
            Optional ByVal delta As Double = 0.001) As Boolean
            Return pt1.DistanceTo(pt2) <= delta
        End Function

        ''' <summary>
        ''' Gets point with the given distance and direction.
        ''' </summary>
        ''' <param name="source">The starting point.</param>
        ''' <param name="distance">The distance.</param>
        ''' <param name="direction">The direction in radians.</param>
        ''' <returns>The new point.</returns>
        <Extension()> _
        Public Function GetPoint(ByVal source As Point, ByVal distance As Single, ByVal direction As  _
           Double) As Point
            ' Conversion to Integer rounds to nearest with ties to even, so 0.5 becomes 0 and 1.5
            ' becomes 2.
            Return New Point( _
               CType(CType(source.X, Double) + (Math.Cos(direction) * CType(distance, Double)), Integer), _
               CType(CType(source.Y, Double) + (Math.Sin(direction) * CType(distance, Double)), Integer))
        End Function

        ''' <summary>
        ''' Converts a given point to IntPoint, using the given scale.
        ''' </summary>
        ''' <param name="source">The point to convert.</param>
        ''' <param name="scale">The scale.</param>
        ''' <returns>Returns the converted point.</returns>
        <Extension()> _
        Public Function ToPointInt(ByVal source As Point, ByVal scale As UInt32) As IntPoint

            ParadigmClipperError.ValidateScale(scale)

            ' The same rounding rule as the PointF overload applies. With integer input, a product
            ' below 2^53 is exact.
            Return New IntPoint( _
                        CType(CType(source.X, Double) * scale, Long), _
                        CType(CType(source.Y, Double) * scale, Long))

        End Function

#End Region

#End Region

#Region " Doubles "

        ''' <summary>
        ''' Determines if the given double is Infinity or NaN.
        ''' </summary>
        ''' <param name="this">This double value to test.</param>
        ''' <returns>Returns True if this is either infinity or NaN.</returns>
        <Extension()> _
        Public Function IsNaNOrInfinity(ByVal this As Double) As Boolean
            Return Double.IsInfinity(this) OrElse Double.IsNaN(this)
        End Function

        ''' <summary>
        ''' Determines if the given single is Infinity or NaN.
        ''' </summary>
        ''' <param name="this">This single value to test.</param>
        ''' <returns>Returns True if this is either infinity or NaN.</returns>
        <Extension()> _
        Public Function IsNaNOrInfinity(ByVal this As Single) As Boolean
            Return Single.IsInfinity(this) OrElse Single.IsNaN(this)
        End Function

        ''' <summary>
        ''' Determines if value is within tolerance of this double.
        ''' </summary>
        ''' <param name="this">The double to compare.</param>
        ''' <param name="value">The other double to compare.</param>
        ''' <param name="tolerance">The tolerance.</param>
        ''' <returns>True if the difference is less than or equal to the tolerance, else 
        ''' false.</returns>
        <Extension()> _
        Public Function EqualWithinTolerance(ByVal this As Double, ByVal value As Double, _
           ByVal tolerance As Double) As Boolean

            ' The test is inclusive, so tolerance 0 means exact equality. If either value is NaN
            ' the result is False.
            Return Math.Abs(this - value) <= tolerance

        End Function

        ''' <summary>
        ''' Determines if the value is within tolerance of this float.
        ''' </summary>
        ''' <param name="this">The float to compare.</param>
        ''' <param name="value">The other float to compare.</param>
        ''' <param name="tolerance">The tolerance.</param>
        ''' <returns>True if the difference is less than or equal to the tolerance, else 
        ''' false.</returns>
        <Extension()> _
        Public Function EqualWithinTolerance(ByVal this As Single, ByVal value As Single, _
           ByVal tolerance As Single) As Boolean

            ' The Single overload follows the same rule, computed in Single.
            Return Math.Abs(this - value) <= tolerance

        End Function

        ''' <summary>this is less than value, or within tolerance of it (the parametric shapes' comparisons).</summary>
        <Extension()> _
        Public Function LessThanOrEqualWithinTolerance(ByVal this As Double, ByVal value As Double, ByVal tolerance As Double) As Boolean
            Return this <= value + tolerance
        End Function

        ''' <summary>this is greater than value, or within tolerance of it.</summary>
        <Extension()> _
        Public Function GreaterThanOrEqualWithinTolerance(ByVal this As Double, ByVal value As Double, ByVal tolerance As Double) As Boolean
            Return this >= value - tolerance
        End Function

#End Region

#Region " Object "

        ''' <summary>
        ''' Swaps the value of this with other.
        ''' </summary>
        ''' <typeparam name="T">The type of the values.</typeparam>
        ''' <param name="this">The value to swap with the other value.</param>
        ''' <param name="other">The value to swap with this value.</param>
        <Extension()> _
        Public Sub SwapWith(Of T)(ByRef this As T, ByRef other As T)

            ' For reference types only the references are exchanged; for structures the values are
            ' copied.
            Dim temp As T = this
            this = other
            other = temp

        End Sub

#End Region

#Region " Keeper "

        ''' <summary>
        ''' Gets the previous node. If node is the first node of the LinkedList the previous 
        ''' node will be the last node in the LinkedList.
        ''' </summary>
        ''' <typeparam name="T">The ValueType of the LinkList node.</typeparam>
        ''' <param name="node">The LinkedList node to get the previous 
        ''' node from.</param>
        ''' <returns>Returns the previous node.</returns>
        <Extension(), DebuggerStepThrough()> _
        Public Function PreviousWrap(Of T)(ByVal node As LinkedListNode(Of T)) As _
            LinkedListNode(Of T)

            ' The node must belong to a list. In a one-node list the node is its own previous.
            If node.Previous Is Nothing Then
                Return node.List.Last
            Else
                Return node.Previous
            End If

        End Function

        ''' <summary>
        ''' Gets the next node. If node is the last node of the LinkedList the next
        ''' node will be the first node in the LinkedList.
        ''' </summary>
        ''' <typeparam name="T">The ValueType of the LinkedList node.</typeparam>
        ''' <param name="node">The LinkedList node to get the next 
        ''' node from.</param>
        ''' <returns>Returns the next node.</returns>
        <Extension(), DebuggerStepThrough()> _
        Public Function NextWrap(Of T)(ByVal node As LinkedListNode(Of T)) As _
            LinkedListNode(Of T)

            ' The node must belong to a list. In a one-node list the node is its own next.
            If node.Next Is Nothing Then
                Return node.List.First
            Else
                Return node.Next
            End If

        End Function

#End Region

#Region " IEnumerable "

        ''' <summary>
        ''' Gets if the source sequence contains the pattern.
        ''' </summary>
        ''' <typeparam name="T">The type of elements in the collections.</typeparam>
        ''' <param name="source">The source sequence. Typically a list.</param>
        ''' <param name="pattern">The values to search for within source.</param>
        ''' <returns>Returns true if source contains the pattern or false if no match is 
        ''' found.</returns>
        ''' <remarks></remarks>
        <Extension()> _
        Public Function Contains(Of T)(ByVal source As IEnumerable(Of T), ByVal _
                                       pattern As IEnumerable(Of T), _
                                       Optional ByVal eq As IEqualityComparer(Of T) = Nothing) As Boolean
            ' The pattern is enumerated again for every Count and every comparison, so it must
            ' yield the same items each time.
            If pattern Is Nothing Then Throw New ArgumentNullException("pattern")

            'Ensure we have comparer to compare objects
            If eq Is Nothing Then eq = EqualityComparer(Of T).Default

            'Allocate a queue to store the elements on the way.
            Dim q = New Queue(Of T)(pattern.Count)

            ' This keeps a sliding window of pattern length. Source {1, 2, 3, 4} with pattern {2,
            ' 3} tests [1, 2] then [2, 3] and returns True. A source shorter than the pattern
            ' returns False.
            For Each item As T In source
                'Push the current element and keep only the 
                'last N elements (N is pattern length)
                q.Enqueue(item)
                ' An empty pattern never matches, because the window always holds at least one
                ' item after Enqueue.
                If q.Count = pattern.Count Then
                    'Check if we go a match
                    If q.SequenceEqual(pattern, eq) Then Return True
                    'If not, keep shifting the sequence
                    q.Dequeue()
                End If
            Next
            'No match
            Return False
        End Function

#End Region

    End Module

End Namespace
