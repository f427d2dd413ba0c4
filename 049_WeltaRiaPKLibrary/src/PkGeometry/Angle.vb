Option Explicit On
Option Strict On

Imports DorroTo.RenderControl

Namespace PkGeometry

    ''' <summary>
    ''' An angle to store in radians or degrees.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Angle
        Implements IComparable, IComparable(Of Angle), IEquatable(Of Angle)

#Region "Constants"
        ''' <summary>
        ''' Use in the constructor: AngleUnits to specify the angle argument is in Radians.
        ''' </summary>
        ''' <remarks>To ease code readability add this constant as the second parameter 
        ''' in the constructor Angle.
        ''' <example>Dim a1 as New Angle(Math.PI, Angle.InRadians)</example></remarks>
        Public Const InRadians As Boolean = True
        ''' <summary>
        ''' Use in the constructor: AngleUnits to specify the angle argument is in Degrees.
        ''' </summary>
        ''' <remarks>To ease code readability add this constant as the second parameter 
        ''' in the constructor Angle.
        ''' <example>Dim a1 as New Angle(180, Angle.InDegrees)</example></remarks>
        Public Const InDegrees As Boolean = False
#End Region

#Region "Private Properties"
        ''' <summary>
        ''' Only the unit given to the constructor is stored, and the other is computed on first
        ''' read and cached. A default Angle has neither, so it reads as 0 in both units.
        ''' </summary>
        Private _radians As Nullable(Of Double)
        Private _degrees As Nullable(Of Double)
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Create a new angle, use the constant angle type InDegrees or InRadians to 
        ''' indicate the type of the first constructor argument.
        ''' </summary>
        ''' <param name="angleValue">The value of the angle in either radians or degrees.</param>
        ''' <param name="radians">Type of the angle to create: InRadians, InDegrees (constants)</param>
        ''' <remarks>InRadians is the default angle type if no value is supplied.</remarks>
        Public Sub New(ByVal angleValue As Double, Optional ByVal radians As Boolean = Angle.InRadians)
            ' The flag is True for radians, so Angle.InRadians and Angle.InDegrees map straight
            ' onto it. With no flag the value is taken as radians.
            If radians Then
                Me._radians = angleValue
            Else
                Me._degrees = angleValue
            End If
        End Sub
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Gets the value of the angle in degrees.
        ''' </summary>
        ''' <value>The angle in degrees</value>
        ''' <remarks></remarks>
        Public ReadOnly Property Degrees() As Double
            Get
                ' With neither unit set the Angle is default-initialised, so 0 is returned and
                ' nothing is cached.
                If Not Me._degrees.HasValue Then
                    If Not Me._radians.HasValue Then
                        Return 0
                    Else
                        ' The cache is written only to the instance the getter runs on, so a copy
                        ' taken before the first read converts again on its own.
                        Me._degrees = Primes.PrimeHelper.ConvertRadiansToDegrees(Me._radians.Value)
                    End If
                End If
                Return Me._degrees.Value
            End Get

        End Property

        ''' <summary>
        ''' Gets the value of the angle in radians.
        ''' </summary>
        ''' <value>The angle in radians</value>
        ''' <remarks></remarks>
        Public ReadOnly Property Radians() As Double
            Get
                If Not Me._radians.HasValue Then
                    If Not Me._degrees.HasValue Then
                        Return 0
                    Else
                        Me._radians = Primes.PrimeHelper.ConvertDegreesToRadians(Me._degrees.Value)
                    End If
                End If
                Return Me._radians.Value
            End Get
        End Property

        ''' <summary>
        ''' Gets the value of the angle in radians as single precision.
        ''' </summary>
        ''' <value>The angle in radians as single precision</value>
        ''' <remarks></remarks>
        Public ReadOnly Property RadiansF As Single
            Get
                ' Narrowing to Single keeps about seven significant digits, so Radians and
                ' RadiansF can differ in the last places.
                Return CType(Me.Radians, Single)
            End Get

        End Property

        ''' <summary>
        ''' Gets the value of the angle in degrees as single precision
        ''' </summary>
        ''' <value>The angle in degrees as single precision</value>
        ''' <remarks></remarks>
        Public ReadOnly Property DegreesF As Single
            Get
                Return CType(Me.Degrees, Single)
            End Get

        End Property

        ''' <summary>
        ''' Gets the absolute value of the angle in radians in relation to the positive 
        ''' x axis.
        ''' </summary>
        ''' <value>The absolute value of the angle in radians.</value>
        ''' <remarks>The absolute value is a positive angle between 0 and 2* Math.PI.</remarks>
        Public ReadOnly Property AbsoluteRadians As Double
            Get
                ' The value is normalised by GetAbsolute, so NaN or infinite radians give 0 here
                ' instead of propagating.
                Return GetAbsolute(Me.Radians)
            End Get
        End Property

#End Region

#Region "Operators"

        ''' <summary>
        ''' Every arithmetic operator works on radians and builds a radians Angle, so degrees are
        ''' only recomputed when Degrees is read. A Double operand is always taken as radians: angle
        ''' + 90 adds 90 radians, not 90 degrees.
        ''' </summary>
        Public Shared Operator +(ByVal left As Angle, ByVal right As Angle) As Angle
            Return New Angle(left.Radians + right.Radians, Angle.InRadians)
        End Operator

        Public Shared Operator +(ByVal left As Angle, ByVal right As Double) As Angle
            Return New Angle(left.Radians + right, Angle.InRadians)
        End Operator

        Public Shared Operator +(ByVal left As Double, ByVal right As Angle) As Angle
            Return New Angle(left + right.Radians, Angle.InRadians)
        End Operator

        Public Shared Operator -(ByVal left As Angle, ByVal right As Angle) As Angle
            Return New Angle(left.Radians - right.Radians, Angle.InRadians)
        End Operator

        Public Shared Operator -(ByVal left As Angle, ByVal right As Double) As Angle
            Return New Angle(left.Radians - right, Angle.InRadians)
        End Operator

        Public Shared Operator -(ByVal left As Double, ByVal right As Angle) As Angle
            Return New Angle(left - right.Radians, Angle.InRadians)
        End Operator

        ''' <summary>
        ''' The raw radian values are multiplied and the result is not normalised, so π times 2
        ''' gives 2π, not 0.
        ''' </summary>
        Public Shared Operator *(ByVal left As Angle, ByVal right As Angle) As Angle
            Return New Angle(left.Radians * right.Radians, Angle.InRadians)
        End Operator

        Public Shared Operator *(ByVal left As Angle, ByVal right As Double) As Angle
            Return New Angle(left.Radians * right, Angle.InRadians)
        End Operator

        Public Shared Operator *(ByVal left As Double, ByVal right As Angle) As Angle
            Return New Angle(left * right.Radians, Angle.InRadians)
        End Operator

        ''' <summary>
        ''' Divides an angle by an angle. If the operation results in division by 0, the result is infinity.
        ''' </summary>
        ''' <param name="left">The angle to be divided.</param>
        ''' <param name="right">The angle to divide by.</param>
        ''' <returns>If the operation results in division by 0, the result is infinity; otherwise the angle resulting from the division.</returns>
        Public Shared Operator /(ByVal left As Angle, ByVal right As Angle) As Angle
            ' Any zero divisor gives +Infinity whatever the dividend, so 0 / 0 and -1 / 0 both
            ' give +Infinity. Such an angle reports Quadrant.NotSet.
            If right.Radians = 0 Then
                Return New Angle(Double.PositiveInfinity, Angle.InRadians)
            End If

            Return New Angle(left.Radians / right.Radians, Angle.InRadians)
        End Operator

        ''' <summary>
        ''' Divides an angle by a scalar. If the operation results in division by 0, the result is infinity.
        ''' </summary>
        ''' <param name="left">The angle to be divided.</param>
        ''' <param name="right">The scalar to divide by.</param>
        ''' <returns>If the operation results in division by 0, the result is infinity; otherwise the angle resulting from the division.</returns>
        Public Shared Operator /(ByVal left As Angle, ByVal right As Double) As Angle
            ' The same zero rule applies to a scalar divisor.
            If right = 0 Then
                Return New Angle(Double.PositiveInfinity, Angle.InRadians)
            End If

            Return New Angle(left.Radians / right, Angle.InRadians)
        End Operator

        ''' <summary>
        ''' Divides a scalar by an angle. If the operation results in division by 0, the result is infinity.
        ''' </summary>
        ''' <param name="left">The scalar to be divided.</param>
        ''' <param name="right">The angle to divide by.</param>
        ''' <returns>If the operation results in division by 0, the result is infinity; otherwise the angle resulting from the division.</returns>
        Public Shared Operator /(ByVal left As Double, ByVal right As Angle) As Angle
            ' The same zero rule applies when a scalar is divided by an angle.
            If right.Radians = 0 Then
                Return New Angle(Double.PositiveInfinity, Angle.InRadians)
            End If

            Return New Angle(left / right.Radians, Angle.InRadians)
        End Operator

        ''' <summary>
        ''' Equality is an exact Double comparison of radians with no tolerance and no
        ''' normalisation, so 0 and 2π are unequal.
        ''' </summary>
        Public Shared Operator =(ByVal left As Angle, ByVal right As Angle) As Boolean
            Return left.Equals(right)
        End Operator

        Public Shared Operator <>(ByVal left As Angle, ByVal right As Angle) As Boolean
            Return Not left.Equals(right)
        End Operator

        ''' <summary>
        ''' Ordering also uses raw radians, so -π/2 sorts below 0 even though its absolute angle is
        ''' 3π/2.
        ''' </summary>
        Public Shared Operator <(ByVal left As Angle, ByVal right As Angle) As Boolean
            Return left.Radians < right.Radians
        End Operator

        Public Shared Operator <(ByVal left As Angle, ByVal right As Double) As Boolean
            Return left.Radians < right
        End Operator

        Public Shared Operator >(ByVal left As Angle, ByVal right As Angle) As Boolean
            Return left.Radians > right.Radians
        End Operator

        Public Shared Operator >(ByVal left As Angle, ByVal right As Double) As Boolean
            Return left.Radians > right
        End Operator

        Public Shared Operator <=(ByVal left As Angle, ByVal right As Angle) As Boolean
            Return left.Radians <= right.Radians
        End Operator

        Public Shared Operator <=(ByVal left As Angle, ByVal right As Double) As Boolean
            Return left.Radians <= right
        End Operator

        Public Shared Operator >=(ByVal left As Angle, ByVal right As Angle) As Boolean
            Return left.Radians >= right.Radians
        End Operator

        Public Shared Operator >=(ByVal left As Angle, ByVal right As Double) As Boolean
            Return left.Radians >= right
        End Operator

        ''' <summary>
        ''' Creates an angle with the specified value in radians.
        ''' </summary>
        ''' <param name="v">The number of radians.</param>
        ''' <returns>The angle with the specified value in radians.</returns>
        Public Shared Widening Operator CType(ByVal v As Double) As Angle
            ' This conversion is Widening, so any Double converts silently and is always read as
            ' radians.
            Return New Angle(v, Angle.InRadians)
        End Operator

#End Region

#Region "Overrides"
        Public Overloads Function Equals(ByVal other As Angle) As Boolean Implements IEquatable(Of Angle).Equals
            Return Me.Radians = other.Radians
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Only a boxed Angle can match. Any other type, including a Double of the same value,
            ' gives False.
            If obj IsNot Nothing AndAlso CType(obj, Object).GetType.FullName = GetType(Angle).FullName Then
                Return Me.Equals(CType(obj, Angle))
            End If
            Return False
        End Function

        ''' <summary>
        ''' The hash is taken from Radians, matching Equals, so equal angles hash alike.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Me.Radians.GetHashCode
        End Function

        Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If obj IsNot Nothing AndAlso CType(obj, Object).GetType.FullName = GetType(Angle).FullName Then
                Return Me.CompareTo(CType(obj, Angle))
            End If
            ' If the argument is Nothing or not an Angle, this instance sorts after it.
            Return 1
        End Function

        Public Overloads Function CompareTo(ByVal other As Angle) As Integer Implements IComparable(Of Angle).CompareTo
            ' Double.CompareTo sorts NaN below every number, so a NaN angle comes first in a
            ' sorted list.
            Return Me.Radians.CompareTo(other.Radians)
        End Function

#End Region

#Region "Methods"

#Region "Quadrants"
        ''' <summary>
        ''' Gets the quadrant the angle is in using the absolute value of the angle.
        ''' </summary>
        ''' <param name="tolerance">Determines if the angle is ]within [tolerance]
        ''' of one of the axes. The default value is 0.</param>
        ''' <returns>The quadrant the angle is in or is near, Quadrant.NotSet if the 
        ''' angle can not be determined.</returns>
        ''' <remarks></remarks>
        Public Function GetQuadrant(Optional ByVal tolerance As Double = 0) As Quadrant
            Return GetQuadrant(Me.Radians, tolerance)
        End Function

        ''' <summary>
        ''' Returns the quadrant the angle is in using the absolute value of the angle.
        ''' </summary>
        ''' <param name="angle">The angle to get the quadrant for in radians.</param>
        ''' <returns>The quadrant the angle is in or is near, Quadrant.NotSet if the 
        ''' angle can not be determined.</returns>
        ''' <param name="tolerance">Determines if the angle is ]within [tolerance]
        ''' of one of the axes. The default value is 0.</param>
        Public Shared Function GetQuadrant(ByVal angle As Double, _
            Optional ByVal tolerance As Double = 0) As Quadrant

            ' This check runs before normalising because GetAbsolute turns NaN and infinity into
            ' 0, which would otherwise report PositiveXAxis.
            If angle.IsNaNOrInfinity Then
                Return Quadrant.NotSet
            End If

            ' After this line -π/2 becomes 3π/2 and 5π becomes π.
            angle = GetAbsolute(angle)

            ' Axes are tested before the open quadrant ranges so that tolerance wins near an axis.
            ' The 2π test catches values just below a full turn: with tolerance 0.01, 2π - 0.005
            ' is PositiveXAxis. With a tolerance of π/4 or more, the first matching axis in this
            ' order wins.
            If (angle.EqualWithinTolerance(0, tolerance)) OrElse _
                (angle.EqualWithinTolerance(Math.PI * 2, tolerance)) Then
                Return Quadrant.PositiveXAxis
            ElseIf (angle.EqualWithinTolerance((Math.PI * 0.5), tolerance)) Then
                Return Quadrant.PositiveYAxis
            ElseIf (angle.EqualWithinTolerance(Math.PI * 1.5, tolerance)) Then
                Return Quadrant.NegativeYAxis
            ElseIf (angle.EqualWithinTolerance(Math.PI, tolerance)) Then
                Return Quadrant.NegativeXAxis

            ElseIf (angle < Math.PI * 0.5) Then
                Return Quadrant.I
            ElseIf (angle < Math.PI) Then
                Return Quadrant.II
            ElseIf (angle < Math.PI * 1.5) Then
                Return Quadrant.III
            Else
                ' The remaining range here is (3π/2, 2π).
                Return Quadrant.IV
            End If

        End Function

        ''' <summary>
        ''' Gets the quadrant(s) the arc sweep from start angle to end angle traverses in a 
        ''' clockwise direction.
        ''' <para>If the start and end angle are the same and within tolerance the sweep is 
        ''' determined to be a full circle.</para>
        ''' </summary>
        ''' <param name="endAngle">The angle in radians of the arc's end.</param>
        ''' <param name="tolerance">An optional value to determine if the start and end angle 
        ''' are equal and thus the arc has a sweep angle of 0 or 360.</param>
        ''' <returns>The quadrants the arc uses. Quadrant.NotSet if the angle's absolute values 
        ''' can not be determined.</returns>
        Public Function GetSweepQuadrants(ByVal endAngle As Angle, Optional ByVal tolerance As Double = 0) As Quadrant
            Return GetSweepQuadrants(Me.Radians, endAngle.Radians, tolerance)
        End Function

        ''' <summary>
        ''' Gets the quadrant(s) the arc sweep from start angle to end angle traverses in a 
        ''' clockwise direction.
        ''' <para>If the start and end angle are the same and within tolerance the sweep is 
        ''' determined to be a full circle.</para>
        ''' </summary>
        ''' <param name="startAngle">The angle in radians of the arc's start.</param>
        ''' <param name="endAngle">The angle in radians of the arc's end.</param>
        ''' <param name="tolerance">An optional value to determine if the start and end angle 
        ''' are equal and thus the arc has a sweep angle of 0 or 360.</param>
        ''' <returns>The quadrants the arc uses. Quadrant.NotSet if the angle's absolute values 
        ''' can not be determined.</returns>
        Public Shared Function GetSweepQuadrants(ByVal startAngle As Double, ByVal endAngle As Double, Optional ByVal tolerance As Double = 0) As Quadrant
            ' The result starts with no bits set, and each sector crossed is added with Or.
            Dim quadrants As Quadrant
            ' The tolerance is doubled because the sweep is the difference of two angles, each of
            ' which may be off by the tolerance. A tolerance of 0.001 allows 0.002.
            Dim tolSweep As Double = tolerance * 2

            'Get start, end angles and sort them in a clockwise order
            Dim minAngle As New Angle(startAngle)
            Dim maxAngle As New Angle(endAngle)
            ' The sweep is taken from the raw radians, not the absolute values. A start of 0 and
            ' an end of 3π gives a sweep of 3π and a full circle.
            Dim sweep As Double = endAngle - startAngle

            ' The ends are put in ascending order, so the walk below always runs counter-clockwise
            ' from the smaller raw value. Passing (1, 0) or (0, 1) gives the same result.
            If (sweep < 0) Then
                Angle.Swap(minAngle, maxAngle)
                sweep = Math.Abs(sweep)
            End If
            'If the sweep is 360 degrees change the sweep to 0 if the max and min angles
            'are equal within double the tolerance.
            If sweep.EqualWithinTolerance(0, tolSweep) Then
                ' Making both ends equal gives a single matching quadrant, so a near-zero sweep
                ' returns only the start angle's quadrant or axis.
                maxAngle = minAngle
                sweep = 0
            End If

            Dim minQuadrant As Quadrant = minAngle.GetQuadrant(tolerance)
            Dim maxQuadrant As Quadrant = maxAngle.GetQuadrant(tolerance)

            If minQuadrant = Quadrant.NotSet _
               OrElse maxQuadrant = Quadrant.NotSet Then
                ' Only NaN or infinite ends reach here. The check comes before the full-circle
                ' test, so such input never reports FullCircle.
                Return Quadrant.NotSet
            End If

            ' A sweep of 2π or more, within the doubled tolerance, covers every quadrant and axis
            ' whatever the ends are.
            If sweep > Math.PI * 2 OrElse _
               sweep.EqualWithinTolerance(Math.PI * 2, tolSweep) Then
                'If the sweep is large than 360 degrees return a full circle
                Return Quadrant.FullCircle
            End If

            ' The counter-clockwise list starts at the start quadrant and wraps, with axes between
            ' the quadrants, so crossing an axis adds that axis flag too.
            Dim sectors As IList(Of Quadrant) = Angle.GetQuadrantsWithAxes(minQuadrant)

            ' The walk collects every sector from the start's up to and including the end's. For
            ' example, start π/4 (I) and end 5π/4 (III) give I, PositiveYAxis, II, NegativeXAxis
            ' and III. The end quadrant is always in the list, so the walk stops.
            For Each q As Quadrant In sectors
                quadrants = quadrants Or q
                If q = maxQuadrant Then Exit For
            Next

            ' Example: start 0.2 and end 2π + 0.1 both fall in I, and the walk above stopped after
            ' one step.
            If sweep > Math.PI AndAlso minQuadrant = maxQuadrant Then
                'If the sweep is large than 180 degrees and the arc's start and end angles 
                'are in the same quadrant, add all quadrants.
                quadrants = Quadrant.AllQuadrantArc
            End If
            ' FullCircle is only returned by the sweep test above. A walk whose bits add up to the
            ' same value is reported as AllQuadrantArc.
            If quadrants = Quadrant.FullCircle Then
                quadrants = Quadrant.AllQuadrantArc
            End If

            Return quadrants
        End Function

#End Region

#Region "Help Methods"

        ''' <summary>
        ''' Returns the absolute value of the specified angle.
        ''' <example> GetAbsolute( 5 * Math.PI) 
        ''' <para>returns</para>
        ''' <para>Math.PI.</para>
        ''' </example>
        ''' </summary>
        ''' <param name="radians">The angle to get the absolute value of.</param>
        ''' <returns>The absolute value = <paramref name="radians"/> Mod 2*PI.</returns>
        Public Shared Function GetAbsolute(ByVal radians As Double) As Double
            ' NaN and infinity map to 0, so callers that must detect them have to test first, as
            ' GetQuadrant does.
            If radians.IsNaNOrInfinity Then Return 0
            ' Mod on Doubles keeps the sign of the dividend: -π/2 Mod 2π is -π/2, which the next
            ' step lifts to 3π/2. A tiny negative remainder such as -1E-17 plus 2π rounds to
            ' exactly 2π, so the result can equal 2π.
            radians = radians Mod (Math.PI * 2)
            If radians < 0 Then
                radians += (Math.PI * 2)
            End If
            Return radians
        End Function

        ''' <summary>
        ''' Swaps the values of the supplied angles. 
        ''' </summary>
        ''' <param name="left">The angle to be swapped with the right value.</param>
        ''' <param name="right">The angle to be swapped with the left value.</param>
        Public Shared Sub Swap(ByRef left As Angle, ByRef right As Angle)
            ' Both parameters are ByRef, so the caller's variables are exchanged.
            Extensions.SwapWith(left, right)
        End Sub

        ''' <summary>
        ''' Returns a list of the four quadrants and the four axes starting with the start value.
        ''' <para>The list is ordered counter clockwise unless clockwise is True.</para>
        ''' </summary>
        ''' <param name="start">The quadrant to start the sector list with.</param>
        ''' <param name="clockwise">If True the list is ordered clockwise, 
        ''' otherwise counter clockwise.</param>
        ''' <returns>List of the quadrants and axes.</returns>
        ''' <example>
        ''' GetQuadrantsWithAxes(Quadrant.I)
        ''' List - 1st value: Quadrant.I
        ''' 2nd value: Quadrant.PositiveYAxis
        ''' 3rd value: Quadrant.II
        ''' </example>
        Public Shared Function GetQuadrantsWithAxes(Optional ByVal start As Quadrant = Quadrant.PositiveXAxis, _
            Optional ByVal clockwise As Boolean = False) As IList(Of Quadrant)

            Dim q As System.Collections.Generic.Queue(Of Quadrant)

            If Not clockwise Then
                ' The list starts at PositiveXAxis and runs counter-clockwise, with each axis
                ' before the quadrant that follows it.
                q = New Generic.Queue(Of Quadrant)(New Quadrant() {Quadrant.PositiveXAxis, Quadrant.I, Quadrant.PositiveYAxis, Quadrant.II, Quadrant.NegativeXAxis, Quadrant.III, Quadrant.NegativeYAxis, Quadrant.IV})
            Else
                q = New Generic.Queue(Of Quadrant)(New Quadrant() {Quadrant.PositiveXAxis, Quadrant.IV, Quadrant.NegativeYAxis, Quadrant.III, Quadrant.NegativeXAxis, Quadrant.II, Quadrant.PositiveYAxis, Quadrant.I})
            End If


            ' A start that is not in the list, such as NotSet or FullCircle, leaves the order
            ' starting at PositiveXAxis. This check also keeps the loop below from rotating
            ' forever.
            If q.Contains(start) Then
                ' Rotating keeps the cyclic order: start II counter-clockwise gives II,
                ' NegativeXAxis, III, NegativeYAxis, IV, PositiveXAxis, I, PositiveYAxis.
                While q.Peek <> start
                    q.Enqueue(q.Dequeue)
                End While
            End If

            Return q.ToList
        End Function

        ''' <summary>
        ''' Returns an list of four quadrant axes starting with the start value.
        ''' </summary>
        ''' <param name="start">The Axis to start the list with</param>
        ''' <param name="clockwise">If True the list is ordered clockwise, 
        ''' otherwise counter clockwise.</param>
        ''' <returns>List of four quadrants (axes)</returns>
        ''' <example>
        ''' List - 1st value: Quadrant.PositiveXAxis
        ''' 2nd value: Quadrant.PositiveYAxis
        ''' 3rd value: Quadrant.NegativeXAxis
        ''' 4th value: Quadrant.NegativeYAxis
        ''' </example>
        Public Shared Function GetQuadrantAxes(Optional ByVal start As Quadrant = Quadrant.PositiveXAxis, _
                  Optional ByVal clockwise As Boolean = False) As IList(Of Quadrant)

            Dim q As System.Collections.Generic.Queue(Of Quadrant)

            If (clockwise = False) Then
                q = New Generic.Queue(Of Quadrant)(New Quadrant() {Quadrant.PositiveXAxis, Quadrant.PositiveYAxis, Quadrant.NegativeXAxis, Quadrant.NegativeYAxis})
            Else
                q = New Generic.Queue(Of Quadrant)(New Quadrant() {Quadrant.PositiveXAxis, Quadrant.NegativeYAxis, Quadrant.NegativeXAxis, Quadrant.PositiveYAxis})
            End If


            ' Only axes are in this list, so a quadrant such as Quadrant.I as start returns the
            ' list from PositiveXAxis.
            If q.Contains(start) Then
                While q.Peek <> start
                    q.Enqueue(q.Dequeue)
                End While
            End If

            Return q.ToList
        End Function

#End Region

#End Region

#Region "Base Class Methods"

        ''' <summary>
        ''' Gives a string representation of the angle in radians and degrees.
        ''' </summary>
        ''' <returns>A string describing this object.</returns>
        ''' <remarks></remarks>
        <System.Diagnostics.DebuggerStepThrough()> _
        Public Overrides Function ToString() As String
            ' Four significant digits are shown, so the text is for display and does not
            ' round-trip. For example, π prints as 3.142r (180°).
            Return String.Format("{0:G4}r ({1:G4}°)", Me.Radians, Me.Degrees)
        End Function

#End Region

    End Structure

End Namespace
