Imports System.Drawing
Imports System.Runtime.InteropServices
Imports WeltaRia.PKLibrary.ClipperLib
Imports WeltaRia.PKLibrary.PkGeometry


''' <summary>
''' Represents an ordered pair of double x- and y-coordinates.
''' </summary>
Public Structure PointD
    Implements IComparable(Of PointD), IEquatable(Of PointD)


    ''' <summary>
    ''' Stores the X-coordinate of an object
    ''' </summary>
    ''' <remarks></remarks>
    Public X As Double


    ''' <summary>
    ''' Stores the Y-coordinate of an object
    ''' </summary>
    ''' <remarks></remarks>
    Public Y As Double

    ''' <summary>
    '''Gets an empty Point. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This is a static property and is called using Point.Empty</remarks>
    Public Shared ReadOnly Property Empty() As PointD
        Get
            ' Empty is (Double.MinValue, Double.MinValue) rather than (0, 0), so a real point
            ' at the origin is never mistaken for empty. Only an exact match counts:
            ' arithmetic on Empty, such as Empty * 2, overflows to negative infinity and no
            ' longer reads as empty.
            Return New PointD(Double.MinValue, Double.MinValue)
        End Get
    End Property

    ''' <summary>
    ''' Constructor to create a PointD object a set of X and Y Coordinates
    ''' </summary>
    ''' <param name="NewX"></param>
    ''' <param name="NewY"></param>
    ''' <remarks>Stores X and Y Coordinates as Double values</remarks>
    Public Sub New(ByVal NewX As Double, ByVal NewY As Double)
        X = NewX
        Y = NewY
    End Sub

    ''' <summary>
    ''' Constructor to create a PointD object from a System.Drawing.PointF object
    ''' </summary>
    ''' <param name="sourcePoint">SystemDrawingPoint From which to create a PointD</param>
    ''' <remarks>Creates a Point Object to represent an ordered pair of Single Floating point numbers (single-precision numbers) 
    ''' that represent the x-and y-coordinates of a point.</remarks>
    Public Sub New(ByVal sourcePoint As PointF)
        Me.New(sourcePoint.X, sourcePoint.Y)
    End Sub

    ''' <summary>
    ''' Constructor to create a PointD object from a Point object
    ''' </summary>
    ''' <param name="sourcePoint">Point From which to create a PointD</param>
    ''' <remarks>Creates a Point Object to represent an orderd pair of  Integer x-and y-coordinates.</remarks>
    Public Sub New(ByVal sourcePoint As Point)
        Me.New(sourcePoint.X, sourcePoint.Y)
    End Sub

    ''' <summary>
    ''' Constructor to create a PointD object from another PointD object
    ''' </summary>
    ''' <param name="sourcePoint">PointD From which to create a PointD</param>
    ''' <remarks>Creates a PointD Object to represent an ordered pair of Double x-and y-coordinates.</remarks>
    Public Sub New(ByVal sourcePoint As PointD)
        Me.New(sourcePoint.X, sourcePoint.Y)
    End Sub

    ''' <summary>
    ''' Retrieves boolean depending on whether the point belongs to the Empty static readonly PointD
    ''' </summary>
    ''' <value>boolean on whether the point is equal to Point.Empty</value>
    ''' <returns>Boolean True if Point is empty, Otherwise False</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' This is an exact comparison through Equals, with no tolerance applied.
            Return Me = PointD.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns a System.Drawing.Point primitive from the PK PointD
    ''' </summary>
    ''' <returns>System.Drawing.Point</returns>
    ''' <remarks>Rounds the X and Y coordinates to the nearest integer if needed.</remarks>
    Public Function GeneratePoint() As Point
        ' Math.Round with no mode rounds halves to the even integer, so 2.5 becomes 2 and 3.5
        ' becomes 4. CInt throws OverflowException outside the Int32 range, and Empty falls
        ' outside it.
        Return New Point(CInt(Math.Round(Me.X)), CInt(Math.Round(Me.Y)))
    End Function

    ''' <summary>
    ''' Generates a System.Drawing.PointF from the current PointD object
    ''' </summary>
    ''' <returns>System.Drawing.PointF</returns>
    ''' <remarks>Converts the current X and Y coordinates to Single values and retains position.</remarks>
    Public Function GeneratePointF() As PointF
        ' Single keeps about seven significant digits, so 1234567.89 becomes 1234567.875.
        ' Double.MinValue, as held by Empty, turns into negative infinity instead of throwing.
        Return New PointF(CSng(Me.X), CSng(Me.Y))
    End Function

    ''' <summary>
    ''' Operator overload for addition between two PointD Objects
    ''' </summary>
    ''' <param name="left">PointD of the points to be added</param>
    ''' <param name="right">PointD to be added to</param>
    ''' <returns>PointD of left and right</returns>
    ''' <remarks>Adds the X-coordinate of the left with that of the right's and similarly 
    ''' adds the Y coordinates of the left and the right.</remarks>
    Public Shared Operator +(ByVal left As PointD, ByVal right As PointD) As PointD
        Return New PointD(left.X + right.X, left.Y + right.Y)
    End Operator

    ''' <summary>
    ''' Operator overload for adding a scalar to a PointD
    ''' </summary>
    ''' <param name="left">PointD that is being added to</param>
    ''' <param name="right">Double value that is to be added</param>
    ''' <returns>PointD that is the sum of both coordinates and the scaler</returns>
    ''' <remarks>This method supports the addition of a vector in the form a + (b, c), to make (a + b, a + c)
    ''' The new point returned is a new PointD, not the same as the original as new memory is allocated. 
    ''' Thus the original PointD is not changed as this is in the nature of a function call.</remarks>
    Public Shared Operator +(ByVal left As PointD, ByVal right As Double) As PointD
        ' The same scalar is added to both coordinates, shifting the point diagonally: (1, 2)
        ' + 3 gives (4, 5).
        Return New PointD(left.X + right, left.Y + right)
    End Operator

    ''' <summary>
    ''' Operator overload for subtracting two PointD's from each other
    ''' </summary>
    ''' <param name="left">PointD from which you want to subtract</param>
    ''' <param name="right">PointD to subtract with</param>
    ''' <returns>PointD of left and right</returns>
    ''' <remarks>Subtracts X and Y coordinates respectively and Returns them to a New PointD.
    ''' The new point returned is a new PointD, not the same as the original as new memory is allocated. 
    ''' Thus the original PointD is not changed as this is in the nature of a function call.</remarks>
    Public Shared Operator -(ByVal left As PointD, ByVal right As PointD) As PointD
        Return New PointD(left.X - right.X, left.Y - right.Y)
    End Operator

    ''' <summary>
    ''' Operator overload for subtracting a scalar from a PointD
    ''' </summary>
    ''' <param name="left">PointD that is being subtracted from</param>
    ''' <param name="right">Double value that is to be subtracted</param>
    ''' <returns>PointD that is the difference of both coordinates and the scaler</returns>
    ''' <remarks>This method supports the subtraction of a scalar in the form (b, c) - a, to make (b - a, c - a)
    ''' The new point returned is a new PointD, not the same as the original as new memory is allocated. 
    ''' Thus the original PointD is not changed as this is in the nature of a function call.</remarks>
    Public Shared Operator -(ByVal left As PointD, ByVal right As Double) As PointD
        Return New PointD(left.X - right, left.Y - right)
    End Operator

    ''' <summary>
    ''' Operator overload for equality between two PointD objects
    ''' </summary>
    ''' <param name="left">left point to be compared</param>
    ''' <param name="right">right point to be compared</param>
    ''' <returns>Boolean value of whether point being compared are the same or not</returns>
    ''' <remarks>Each coordinate in the first PointD is compared to the corresponding coordinate
    ''' in the second PointD and the method returns true if both coordinates are identical</remarks>
    Public Shared Operator =(ByVal left As PointD, ByVal right As PointD) As Boolean
        ' Equality is exact through Equals, so points differing by 1E-12 are unequal. Use
        ' CloseTo where computed geometry must match.
        Return left.Equals(right)
    End Operator

    ''' <summary>
    ''' Operator overload unequality between two PointD objects
    ''' </summary>
    ''' <param name="left">left point to be compared</param>
    ''' <param name="right">right point to be compared</param>
    ''' <returns>Boolean value of whether point being compared are the same or not</returns>
    ''' <remarks>Each coordinate in the first PointD is compared to the corresponding coordinate
    ''' in the second PointD and the method returns false if either coordinate does not match</remarks>
    Public Shared Operator <>(ByVal left As PointD, ByVal right As PointD) As Boolean
        Return Not left.Equals(right)
    End Operator

    ''' <summary>
    ''' Operator overload for multiplication between two PointD Objects
    ''' </summary>
    ''' <param name="left">PointD of the multiplier</param>
    ''' <param name="right">PointD of the multiplicant</param>
    ''' <returns>PointD point result</returns>
    ''' <remarks>This method multiplies two PointD objects together to produce a PointD result. 
    ''' The new point returned is a new PointD, not the same as the original as new memory is allocated. 
    ''' Thus the original PointD is not changed as this is in the nature of a function call.</remarks>
    Public Shared Operator *(ByVal left As PointD, ByVal right As PointD) As PointD
        ' This is a component-wise product, not a dot or cross product: (2, 3) * (4, 5) gives
        ' (8, 15). VectorDotProduct and SignOfCrossProduct cover those.
        Return New PointD(left.X * right.X, left.Y * right.Y)
    End Operator

    ''' <summary>
    ''' Both coordinates are scaled uniformly: (2, 3) * 1.5 gives (3, 4.5).
    ''' </summary>
    Public Shared Operator *(ByVal left As PointD, ByVal right As Double) As PointD
        Return New PointD(left.X * right, left.Y * right)
    End Operator

    ''' <summary>
    ''' Operator overload for division between two PointD objects
    ''' </summary>
    ''' <param name="left">PointD of the dividend</param>
    ''' <param name="right">PointD of the divisor</param>
    ''' <returns>PointD point result</returns>
    ''' <remarks>This method divides two PointD objects together to produce a PointD result. 
    ''' The new point returned is a new PointD, not the same as the original as new memory is allocated. 
    ''' Thus the original PointD is not changed as this is in the nature of a function call.
    ''' No zero check is made</remarks>
    Public Shared Operator /(ByVal left As PointD, ByVal right As PointD) As PointD
        ' Double division does not throw on zero. A zero component in right gives positive or
        ' negative infinity, or NaN when the matching component of left is also zero.
        Return New PointD(left.X / right.X, left.Y / right.Y)
    End Operator

    ''' <summary>
    ''' Operator overload for division of a PointD by a scalar
    ''' </summary>
    ''' <param name="left">PointD of the dividend</param>
    ''' <param name="right">Double value of the divisor</param>
    ''' <returns>PointD point result</returns>
    ''' <remarks>This method divides both coordinates of a PointD by a scalar to produce a PointD result. 
    ''' The new point returned is a new PointD, not the same as the original as new memory is allocated. 
    ''' Thus the original PointD is not changed as this is in the nature of a function call.
    ''' No zero check is made</remarks>
    Public Shared Operator /(ByVal left As PointD, ByVal right As Double) As PointD
        ' A zero divisor yields infinities or NaN rather than an exception.
        Return New PointD(left.X / right, left.Y / right)
    End Operator

    ''' <summary>
    ''' This Method compares two PointD objects to determine equality
    ''' </summary>
    ''' <param name="other">PointD to be compared</param>
    ''' <returns>Boolean value of whether point being compared are the same or not</returns>
    ''' <remarks>Point being passed into the Equals Method is compared against
    ''' the point it is being compared against, if coordinates do not match return
    ''' false, if they do then all conditions are met and the method returns true</remarks>
    Public Overloads Function Equals(ByVal other As PointD) As Boolean Implements System.IEquatable(Of PointD).Equals
        ' Double.Equals, unlike the = operator on Double, treats NaN as equal to NaN. A point
        ' holding NaN therefore still equals itself and matches its own hash.
        If Not Me.X.Equals(other.X) OrElse Not Me.Y.Equals(other.Y) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Compares two PointD objects for equality
    ''' </summary>
    ''' <param name="obj">Object which you want to compare</param>
    ''' <returns>Boolean value of whether point being compared are the same or not</returns>
    ''' <remarks>Calls the overload method to compare the value of two PointD Objects</remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Anything that is not a boxed PointD, including Nothing, is unequal.
        If TypeOf obj Is PointD Then
            Dim point As PointD = DirectCast(obj, PointD)
            Return Me.Equals(point)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Gets Hash code for a PointD object
    ''' </summary>
    ''' <return>Hash code of the PointD object on which it is called on</return>
    ''' <remarks>Hashes a Tuple object which contains 2 item X and Y</remarks>
    Public Overrides Function GetHashCode() As Integer
        ' This hashes the same two values that Equals compares, so equal points always produce
        ' equal hash codes.
        Return Tuple.Create(Me.X, Me.Y).GetHashCode()
    End Function

    ''' <summary>
    ''' Overrides the ToString method used for building a string representation of a PointD object
    ''' </summary>
    ''' <returns>String containing values of X and Y coordinate</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return "{X=" & Me.X.ToString() & ", Y=" & Me.Y.ToString() & "}"
    End Function

    ''' <summary>
    ''' Compares this PointD to another by its X and Y coordinates
    ''' </summary>
    ''' <param name="oComparePoint"></param>
    ''' <returns>Integer depending on point being compared to another</returns>
    ''' <remarks>Returns an Integer Less than 0 if current coordinate is less than the compare coordinate
    ''' Returns 0 if it is equal, Returns greater than 0 if current coordinate is greater than the compare coordinate</remarks>
    Public Function CompareTo(ByVal oComparePoint As PointD) As Integer Implements IComparable(Of PointD).CompareTo
        'X takes precedence in the compare
        Dim Result As Integer = X.CompareTo(oComparePoint.X)

        'if X is equal then Y takes precedence
        If Result = 0 Then Result = Y.CompareTo(oComparePoint.Y)
        Return Result

    End Function

    ''' <summary>
    ''' Returns the distance between two points
    ''' </summary>
    ''' <param name="point">Point for which we're retrieving the distance</param>
    ''' <returns>Distance as a Double</returns>
    ''' <remarks></remarks>
    Public Function DistanceTo(ByVal point As PointD) As Double
        ' This is the Euclidean distance: from (0, 0) to (3, 4) it is 5. The result is never
        ' negative.
        Return Math.Sqrt(Math.Pow(point.X - Me.X, 2) + Math.Pow(point.Y - Me.Y, 2))
    End Function

    ''' <summary>
    ''' Returns the direction on one point to another as an Angle
    ''' </summary>
    ''' <param name="point">Point to which direction is pointing</param>
    ''' <returns>Angle</returns>
    ''' <remarks></remarks>
    Public Function DirectionTo(ByVal point As PointD) As Angle
        ' Math.Atan2 takes Y before X and returns radians from -π to π, measured from the
        ' positive X axis toward positive Y. From (0, 0) to (0, 1) it yields π/2 before
        ' Angle.GetAbsolute is applied.
        Return New Angle(Angle.GetAbsolute(Math.Atan2(point.Y - Me.Y, point.X - Me.X)), True)
    End Function

    ''' <summary>
    ''' Indicates if two points are approximately at the same position.
    ''' </summary>
    ''' <param name="Point">Point to compare against</param>
    ''' <param name="Delta">Maximum distance between the points for them to still
    ''' be considered equal. Defaults to 0.001</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloseTo(ByVal point As PointD, Optional ByVal delta As Double = 0.001) As Boolean
        Dim Dif As Double

        Dif = Me.DistanceTo(point)
        ' The bound is inclusive, so points exactly delta apart count as close. A delta of
        ' zero demands an exact match, and a negative delta never matches.
        Return Dif <= delta
    End Function

    ''' <summary>
    ''' From the current point in the Direction provided (in radians), find the point a given distance distance away.
    ''' </summary>
    ''' <param name="distance">Distance from original point</param>
    ''' <param name="direction">Direction in radians to head</param>
    ''' <returns>Point object</returns>
    ''' <remarks></remarks>
    Public Function GetPoint(ByVal distance As Double, ByVal direction As Double) As PointD
        ' Direction is in radians from the positive X axis toward positive Y. From (1, 1),
        ' distance 2 at π/2 gives (1, 3), up to the rounding of Math.Cos(π/2), which is not
        ' exactly zero.
        Return New PointD(Me.X + Math.Cos(direction) * distance, Me.Y + Math.Sin(direction) * distance)
    End Function

    ''' <summary>
    ''' Returns a PointD as an IntPoint with the specified scale added.
    ''' </summary>
    ''' <param name="scale">Scale in a uint. Most uses will employ the value 1,000 to preserve approximately 3 decimal places of accuracy.</param>
    ''' <returns>IntPoint</returns>
    ''' <remarks>Scale being a uint effectively makes this method enforce a positive number for scaling. 
    ''' The point will generally be scaled-up to preserve decimal accuracy during integer math operations done by Clipper.
    ''' This method will raise an exception if the scale value is too large.</remarks>
    Public Function ToPointInt(ByVal scale As UInteger) As IntPoint
        ' The scale is validated before use. The multiply then moves decimals into the integer
        ' range: with scale 1000 the point (1.2345, 2) becomes (1234.5, 2000) before IntPoint
        ' takes it.
        ParadigmClipperError.ValidateScale(scale)
        Return New IntPoint(Me.X * Convert.ToDouble(scale), Me.Y * Convert.ToDouble(scale))
    End Function

    ''' <summary>
    ''' Returns a PointD as an IntPoint with the specified scale added.
    ''' </summary>
    ''' <param name="scale">Scale in a Double. Most uses will employ the value 1,000 to preserve approximately 3 decimal places of accuracy.</param>
    ''' <returns>IntPoint</returns>
    ''' <remarks>Scale being a Double makes it possible to use negative values for scaling the point.</remarks>
    Public Function ToPointInt(ByVal scale As Double) As IntPoint
        ' No validation is done here. A negative scale mirrors the point through the origin,
        ' and zero collapses it to (0, 0).
        Return New IntPoint(Me.X * scale, Me.Y * scale)
    End Function

    ''' <summary>
    ''' For example, (1, 2) · (3, 4) = 1*3 + 2*4 = 11. A result of zero means the vectors are
    ''' perpendicular.
    ''' </summary>
    Public Function VectorDotProduct(ByVal other As PointD) As Double
        Return Me.X * other.X + Me.Y * other.Y
    End Function

    ''' <summary>
    ''' Returns the sign of X * right.Y - Y * right.X. The result is 1 when right turns toward
    ''' positive Y from this vector, -1 the other way, and 0 when the vectors are parallel or
    ''' either is zero. For (1, 0) and (0, 1) the result is 1.
    ''' </summary>
    Public Function SignOfCrossProduct(ByVal right As PointD) As Int16
        'Given two vectors, this method returns the sign of their cross product.
        'The sign indicates which way the vectors rotate with respect one another.  (The third dimension
        'rotation would be out of the page; hence, the unit vector is the standard "k" vector.
        'this will not handle more than two dimensions

        If X = 0 OrElse right.Y = 0 Then
            ' Reached only when X * right.Y is zero. If Y * right.X is also zero, both
            ' products vanish and the cross product is zero.
            If Y = 0 OrElse right.X = 0 Then
                Return 0
            End If
        End If
        ' Each product's sign is read from its factors, so opposite-sign cases are decided
        ' without forming the products.
        Dim Negative1 As Boolean = X < 0 Xor right.Y < 0
        Dim Negative2 As Boolean = Y < 0 Xor right.X < 0
        ' The first product is negative and the second is not, so their difference is
        ' negative.
        If Negative1 AndAlso Not Negative2 Then Return -1

        If Not Negative1 Then
            ' This is the mirror case: the first product is not negative and the second is, so
            ' the difference is positive.
            If Negative2 Then Return 1
        End If

        ' Both products have the same sign, and only here are they compared by value.
        Dim CrossZ1 As Double = X * right.Y
        Dim CrossZ2 As Double = Y * right.X

        If CrossZ1 < CrossZ2 Then Return -1
        If CrossZ1 > CrossZ2 Then Return 1

        Return 0
    End Function

End Structure


''' <summary>
''' A comparer for individual doubles that includes a tolerance.
''' </summary>
''' <remarks>Originally created to accommodate sorting trap unresolved heights list.</remarks>
Public Class DoubleComparer
    Implements System.Collections.Generic.IComparer(Of Double)

    Private _tolerance As Double

    Public Sub New(ByVal tolerance As Double)
        Me._tolerance = tolerance
    End Sub

    ''' <summary>
    ''' Compares two doubles with the specified tolerance.
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns>0 if the doubles are essentially equal, otherwise one or -1 depending on which is larger.</returns>
    ''' <remarks></remarks>
    Public Function Compare(ByVal x As Double, ByVal y As Double) As Integer Implements System.Collections.Generic.IComparer(Of Double).Compare
        ' The tolerance test is strict, so a difference exactly equal to the tolerance counts
        ' as unequal, unlike CloseTo. This equality is not transitive: with tolerance 1, 0 ~
        ' 0.8 and 0.8 ~ 1.6, yet 0 < 1.6, so sorted order can depend on input order. A
        ' tolerance of zero or less gives a plain CompareTo.
        If Math.Abs(x - y) < _tolerance Then
            Return 0
        Else
            Return x.CompareTo(y)
        End If
    End Function
End Class

''' <summary>
''' Edges are stored as given, and nothing enforces Left &lt;= Right or any Top/Bottom order.
''' The constructor takes Left, Right, Top, Bottom, which differs from the Left, Bottom, Right,
''' Top order of ZALDETIARectangleF.FromLBRT.
''' </summary>
Public Structure BoundsD

    ''' <summary>
    ''' Stores the X-Coordinate of the Left of the rectangle
    ''' </summary>
    ''' <remarks></remarks>
    Public Left As Double

    ''' <summary>
    ''' Stores the X-Coordinate of the Right of the rectangle
    ''' </summary>
    ''' <remarks></remarks>
    Public Right As Double

    ''' <summary>
    ''' Stores the Y-Coordinate of the Top of the rectangle
    ''' </summary>
    ''' <remarks></remarks>
    Public Top As Double

    ''' <summary>
    ''' Stores the Y-Coordinate of the bottom of the rectangle
    ''' </summary>
    ''' <remarks></remarks>
    Public Bottom As Double

    ''' <summary>
    '''Gets an empty PolygonBounds set to Zero. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This is a static property and is called using PolygonBounds.Empty</remarks>
    Public Shared ReadOnly Property Empty() As BoundsD
        Get
            ' Unlike PointD.Empty, this is all zeros, so a genuine zero-size bounds at the
            ' origin also reports IsEmpty.
            Return New BoundsD(0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Constructor to create a PolygonBounds object from a set of Double dimensions
    ''' </summary>
    ''' <param name="NewLeft"></param>
    ''' <param name="NewRight"></param>
    ''' <param name="NewTop"></param>
    ''' <param name="NewBottom"></param>
    ''' <remarks>Stores all outer dimensions of the rectangle into a Rectangle Object</remarks>
    Public Sub New(ByVal NewLeft As Double, ByVal NewRight As Double, ByVal NewTop As Double, ByVal NewBottom As Double)
        Left = NewLeft
        Right = NewRight
        Top = NewTop
        Bottom = NewBottom
    End Sub

    ''' <summary>
    ''' Retrieves boolean depending on whether the PolygonBounds is empty
    ''' </summary>
    ''' <value>boolean on whether the BoundsD is equal to BoundsD.Empty</value>
    ''' <returns>Boolean True if rectangle is empty, Otherwise False</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            If Me = BoundsD.Empty Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Operator overload for equality between two Rectangular PolygonBounds objects
    ''' </summary>
    ''' <param name="Item1">BoundsD to be compared</param>
    ''' <param name="Item2">BoundsD to be compared with</param>
    ''' <returns>Boolean value of whether rectangles being compared are the same or not</returns>
    ''' <remarks>Compares the Left, Right, Top and Bottom Coordinates and Returns true if all are equal.
    ''' Returns false if either one of them differ.</remarks>
    Public Shared Operator =(ByVal Item1 As BoundsD, ByVal Item2 As BoundsD) As Boolean
        ' Object.Equals on the boxed doubles uses Double.Equals, so NaN edges compare equal.
        ' Or does not short-circuit, so all four edges are always checked.
        If _
            Not Object.Equals(Item1.Left, Item2.Left) Or _
            Not Object.Equals(Item1.Right, Item2.Right) Or _
            Not Object.Equals(Item1.Top, Item2.Top) Or _
            Not Object.Equals(Item1.Bottom, Item2.Bottom) _
        Then
            Return False
        Else
            Return True
        End If
    End Operator

    ''' <summary>
    ''' Operator overload for unequality between two Rectangular PolygonBounds objects
    ''' </summary>
    ''' <param name="Item1">BoundsD to be compared</param>
    ''' <param name="Item2">BoundsD to be compared with</param>
    ''' <returns>Boolean value of whether rectangles being compared are the same or not</returns>
    ''' <remarks>Compares the Left, Right, Top and Bottom Coordinates and Returns false if all are equal.
    ''' Returns true if either one of them differ.</remarks>
    Public Shared Operator <>(ByVal Item1 As BoundsD, ByVal Item2 As BoundsD) As Boolean
        If Item1 = Item2 Then Return False
        Return True
    End Operator

    ''' <summary>
    ''' Overrides the ToString method used for building a string representation of a BoundsD object
    ''' </summary>
    ''' <returns>String containing values of the Left, Right, Top and Bottom coordinates</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return "{L=" & Me.Left.ToString() & ", R=" & Me.Right.ToString() & ", T=" & Me.Top.ToString() & ", B=" & Me.Bottom.ToString() & "}"
    End Function

End Structure
