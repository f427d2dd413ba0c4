' Defines the integer geometry types used by the clipping code. IntPoint holds exact 64-bit
' coordinates and provides equality, arithmetic and two sign tests, one for the cross product and
' one for the dot product. Both sign tests settle the result from operand signs when they can, and
' multiply only when both products share a sign. RangeTest then chooses plain Long products or
' Int128 products, and throws ClipperException past the wider limit. PolyTree keeps a flat list of
' every node beside the inherited child list. The smaller classes are records linked through Next
' and Prev references.
Imports System, System.Collections.Generic, System.IO, System.Text, System.Globalization, System.Runtime.InteropServices
Imports WeltaRia.PKLibrary.ClipperLib
Imports WeltaRia.PKLibrary.PkGeometry

Namespace ClipperLib
    Public Class PolyTree
        Inherits PolyNode
        ''' <summary>
        ''' Flat list of every node in the tree, kept apart from the direct children in m_Childs;
        ''' Clear empties it and Total counts from it.
        ''' </summary>
        Friend m_AllPolys As New List(Of PolyNode)()

        <System.Diagnostics.DebuggerStepThrough()>
        Public Sub Clear()
            ' Each slot is set to Nothing before the list is cleared, and m_Childs is emptied as
            ' well, so after Clear GetFirst returns Nothing and Total returns 0.
            For i As Integer = 0 To m_AllPolys.Count - 1
                m_AllPolys(i) = Nothing
            Next
            m_AllPolys.Clear()
            m_Childs.Clear()
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Public Function GetFirst() As PolyNode
            If (m_Childs.Count > 0) Then
                Return m_Childs(0)
            Else
                Return Nothing
            End If
        End Function

        Public ReadOnly Property Total() As Integer
            Get
                ' Whenever m_AllPolys has entries this reads m_Childs(0), so the tree must then
                ' hold at least one child.
                Dim result As Integer = m_AllPolys.Count
                'with negative offsets, ignore the hidden outer polygon ...
                If result > 0 AndAlso m_Childs(0) IsNot m_AllPolys(0) Then
                    result -= 1
                End If
                Return result
            End Get
        End Property
    End Class
End Namespace

Namespace ClipperLib

    Public Structure IntPoint
        Public X As Long
        Public Y As Long
        Public Sub New(X As Long, Y As Long)
            Me.X = X
            Me.Y = Y
        End Sub 'ctor
        ''' <summary>
        ''' Constructor taking double inputs for point components 
        ''' and converting them to long counterparts through the 
        ''' ClipperBase.Round() method
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        Public Sub New(x As Double, y As Double)
            ' NaN and infinities are rejected before rounding because neither has a Long
            ' counterpart.
            If Double.IsNaN(x) OrElse Double.IsInfinity(x) Then
                Throw New ArgumentOutOfRangeException("x", "Value is not valid, it's NaN or Infinity.")
            End If
            If Double.IsNaN(y) OrElse Double.IsInfinity(y) Then
                Throw New ArgumentOutOfRangeException("y", "Value is not valid, it's NaN or Infinity.")
            End If

            Me.X = Clipper.Round(x)
            Me.Y = Clipper.Round(y)
        End Sub 'ctor
        Public Sub New(pt As IntPoint)
            Me.X = pt.X
            Me.Y = pt.Y
        End Sub

        Public Shared Operator =(a As IntPoint, b As IntPoint) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator
        Public Shared Operator <>(a As IntPoint, b As IntPoint) As Boolean
            Return Not (a.X = b.X AndAlso a.Y = b.Y)
        End Operator

        Public Shared Operator +(left As IntPoint, right As IntPoint) As IntPoint
            Return New IntPoint(left.X + right.X, left.Y + right.Y)
        End Operator

        Public Shared Operator -(left As IntPoint, right As IntPoint) As IntPoint
            Return New IntPoint(left.X - right.X, left.Y - right.Y)
        End Operator

        ''' <summary>
        ''' Agrees with the = operator and returns False for Nothing or any other type; GetHashCode
        ''' hashes the same two fields, so equal points hash alike.
        ''' </summary>
        Public Overrides Function Equals(obj As [Object]) As Boolean
            If obj Is Nothing Then
                Return False
            End If
            If TypeOf obj Is IntPoint Then
                Dim a As IntPoint = DirectCast(obj, IntPoint)
                Return (Me.X = a.X) AndAlso (Me.Y = a.Y)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Gets the sign of the cross product of two vectors defined by four points.
        ''' </summary>
        ''' <param name="leftDx"></param>
        ''' <param name="leftDy"></param>
        ''' <param name="rightDx"></param>
        ''' <param name="rightDy"></param>
        ''' <returns>Sign of cross product (1, 0 or -1).</returns>
        Public Shared Function SignOfCross(leftDx As Long, leftDy As Long, rightDx As Long, rightDy As Long) As Short
            ' Returns the sign of leftDx*rightDy − leftDy*rightDx; a product is zero when either
            ' factor is, and both products zero means the result is 0.
            Dim leftProductZero As Boolean = (leftDx = 0 OrElse rightDy = 0)
            Dim rightProductZero As Boolean = (leftDy = 0 OrElse rightDx = 0)
            If leftProductZero AndAlso rightProductZero Then
                Return 0
            End If
            ' XOR of the two sign bits gives each product's sign without multiplying; a zero
            ' factor can still raise this flag, so the zero cases below decide from the other
            ' product alone.
            Dim leftProductNegative As Boolean = (((leftDx >> 63) And 1L) Xor ((rightDy >> 63) And 1L)) <> 0
            Dim rightProductNegative As Boolean = (((leftDy >> 63) And 1L) Xor ((rightDx >> 63) And 1L)) <> 0

            ' Opposite signs decide at once. Example: leftDx −1, rightDy 2, leftDy 1, rightDx 1
            ' gives −2 against 1, so −3 and −1.
            If leftProductNegative AndAlso Not rightProductNegative Then
                Return -1
            End If
            If Not leftProductNegative AndAlso rightProductNegative Then
                Return 1
            End If
            ' The left product is 0, so the result is the opposite of the right product's sign.
            If leftProductZero Then
                If rightProductNegative Then
                    Return 1
                Else
                    Return -1
                End If
            End If
            ' The right product is 0, so the result is the left product's sign.
            If rightProductZero Then
                If leftProductNegative Then
                    Return -1
                Else
                    Return 1
                End If
            End If

#If Not CLIPPER_EXPLICIT_CAST Then
            If leftProductNegative AndAlso Not rightProductNegative Then
                Return -1
            End If
            If Not leftProductNegative AndAlso rightProductNegative Then
                Return 1
            End If
#End If
            ' From here both products share a sign and their sizes must be compared; RangeTest
            ' keeps Long arithmetic while every component stays within 1073741823 in magnitude and
            ' switches to Int128 otherwise.
            Dim useFullRange As Boolean
            RangeTest(leftDx, useFullRange)
            RangeTest(leftDy, useFullRange)
            RangeTest(rightDx, useFullRange)
            RangeTest(rightDy, useFullRange)

            If useFullRange Then
                Dim left As Int128 = Int128.Int128Mul(leftDx, rightDy)
                Dim right As Int128 = Int128.Int128Mul(leftDy, rightDx)
                If left < right Then
                    Return -1
                Else
                    If left > right Then
                        Return 1
                    Else
                        Return 0
                    End If
                End If
            Else
                ' Every factor here is at most 1073741823 in magnitude, so each product stays well
                ' below Long.MaxValue.
                Dim left As Long = leftDx * rightDy
                Dim right As Long = leftDy * rightDx
                If left < right Then
                    Return -1
                Else
                    If left > right Then
                        Return 1
                    Else
                        Return 0
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Gets the sign of the cross product of two vectors defined by three points.
        ''' </summary>
        ''' <param name="left">First point of left vector.</param>
        ''' <param name="right">Second point of right vector.</param>
        ''' <returns>Sign of cross product (1, 0 or -1).</returns>
        Public Shared Function SignOfCross(left As IntPoint, right As IntPoint) As Short
            Return SignOfCross(left.X, left.Y, right.X, right.Y)
        End Function

        ''' <summary>
        ''' useFullRange is ByRef and is only ever turned on here, so one large component moves
        ''' every later check to the wider limit, where an out-of-range value throws. Example:
        ''' 2000000000 exceeds 1073741823, sets the flag, and is rechecked against
        ''' 4611686018427387903, which it passes.
        ''' </summary>
        Private Shared Sub RangeTest(value As Long, ByRef useFullRange As Boolean)
            If useFullRange Then
                If value > 4611686018427387903L OrElse -value > 4611686018427387903L Then
                    Throw New ClipperException("Coordinate outside allowed range")
                End If
            Else
                If value > 1073741823L OrElse -value > 1073741823L Then
                    useFullRange = True
                    RangeTest(value, useFullRange)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns the sign of leftDx*rightDx + leftDy*rightDy. needsSwap marks an x product
        ''' negative by sign bits, needsToNegate a negative y product; both set gives −1, neither
        ''' gives 1, and a mixed case compares the positive product with the magnitude of the
        ''' negative one.
        ''' </summary>
        Public Shared Function SignOfDotProduct(leftDx As Long, leftDy As Long, rightDx As Long, rightDy As Long) As Short
            ' Both products are zero when each pair has a zero factor.
            If (leftDx = 0 OrElse rightDx = 0) AndAlso (leftDy = 0 OrElse rightDy = 0) Then
                Return 0
            End If

            Dim needsSwap As Boolean = ((leftDx >> 63) And 1) <> ((rightDx >> 63) And 1)
            Dim needsToNegate As Boolean = ((leftDy >> 63) And 1) <> ((rightDy >> 63) And 1)
            If needsSwap AndAlso needsToNegate Then
                Return -1
            End If
            If Not needsSwap AndAlso Not needsToNegate Then
                Return 1
            End If
            Dim useFullRange As Boolean
            RangeTest(leftDx, useFullRange)
            RangeTest(leftDy, useFullRange)
            RangeTest(rightDx, useFullRange)
            RangeTest(rightDy, useFullRange)
            If useFullRange Then
                ' Absolute values on the negative product's factors make both Int128 products
                ' non-negative; after the optional swap, left holds the positive product and right
                ' the size of the negative one, so left < right means the sum is negative.
                If needsSwap Then
                    leftDx = Math.Abs(leftDx)
                    rightDx = Math.Abs(rightDx)
                Else
                    leftDy = Math.Abs(leftDy)
                    rightDy = Math.Abs(rightDy)
                End If
                Dim left As Int128 = Int128.Int128Mul(leftDx, rightDx)
                Dim right As Int128 = Int128.Int128Mul(leftDy, rightDy)
                If needsSwap Then
                    left.SwapWith(right)
                End If
                If left < right Then
                    Return -1
                Else
                    If left > right Then
                        Return 1
                    Else
                        Return 0
                    End If
                End If
            Else
                ' Same comparison in Long. Example: (3, −1) and (2, 4) give x product 6 and y
                ' product −4, needsToNegate, right becomes 4, and 6 > 4 returns 1, matching 6 − 4
                ' = 2.
                Dim left As Long = leftDx * rightDx
                Dim right As Long = leftDy * rightDy

                If needsSwap Then
                    left = Math.Abs(left)
                    left.SwapWith(right)
                Else
                    right = Math.Abs(right)
                End If

                If left < right Then
                    Return -1
                Else
                    If left > right Then
                        Return 1
                    Else
                        Return 0
                    End If
                End If
            End If
        End Function

        Public Shared Function SignOfDotProduct(left As IntPoint, right As IntPoint) As Short
            Return SignOfDotProduct(left.X, left.Y, right.X, right.Y)
        End Function


        Public Overrides Function GetHashCode() As Integer
            Return New Tuple(Of Long, Long)(Me.X, Me.Y).GetHashCode()
        End Function

        <System.Diagnostics.DebuggerStepThrough()>
        Public Overrides Function ToString() As String
            Return String.Format("({0}, {1})", Me.X, Me.Y)
        End Function
    End Structure
    ''' <summary>
    ''' Four independent Long edges; nothing here enforces left ≤ right or top ≤ bottom.
    ''' </summary>
    Public Structure IntRect
        Public left As Long
        Public top As Long
        Public right As Long
        Public bottom As Long

        Public Sub New(l As Long, t As Long, r As Long, b As Long)
            Me.left = l
            Me.top = t
            Me.right = r
            Me.bottom = b
        End Sub
        Public Sub New(ir As IntRect)
            Me.left = ir.left
            Me.top = ir.top
            Me.right = ir.right
            Me.bottom = ir.bottom
        End Sub
    End Structure


    ''' <summary>
    ''' Records two edges and the point where they meet; MyIntersectNodeSort orders these records by
    ''' that point's Y.
    ''' </summary>
    Public Class IntersectNode
        Friend Edge1 As TEdge
        Friend Edge2 As TEdge
        Friend Pt As IntPoint
    End Class

    Public Class MyIntersectNodeSort
        Implements IComparer(Of IntersectNode)
        Public Function Compare(node1 As IntersectNode, node2 As IntersectNode) As Integer Implements IComparer(Of IntersectNode).Compare
            ' Subtracting node1's Y from node2's puts larger Y first: node1 at Y 10 and node2 at Y
            ' 4 give −6, so node1 precedes node2. Equal Y compares as 0 whatever the X values.
            Dim i As Long = node2.Pt.Y - node1.Pt.Y
            If i > 0 Then
                Return 1
            ElseIf i < 0 Then
                Return -1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Node of a singly linked list through Next, holding a Y value and the two bound edges.
    ''' </summary>
    Friend Class LocalMinima
        Friend Y As Long
        Friend LeftBound As TEdge
        Friend RightBound As TEdge
        Friend [Next] As LocalMinima
    End Class

    ''' <summary>
    ''' Node of a singly linked list of Y values through Next.
    ''' </summary>
    Friend Class Scanbeam
        Friend Y As Long
        Friend [Next] As Scanbeam
    End Class

    ''' <summary>
    ''' Node of a doubly linked list of X values through Next and Prev.
    ''' </summary>
    Friend Class Maxima
        Friend X As Long
        Friend [Next] As Maxima
        Friend Prev As Maxima
    End Class

    ''' <summary>
    ''' Pts points into a ring of OutPt linked through Next and Prev; FirstLeft refers to another
    ''' OutRec, and PolyNode ties the record to a tree node.
    ''' </summary>
    Friend Class OutRec
        Friend Idx As Integer
        Friend IsHole As Boolean
        Friend IsOpen As Boolean
        Friend FirstLeft As OutRec
        ' see comments in clipper.pas
        Friend Pts As OutPt
        Friend BottomPt As OutPt
        Friend PolyNode As PolyNode
    End Class

    Friend Class OutPt
        Friend Idx As Integer
        Friend Pt As IntPoint
        Friend [Next] As OutPt
        Friend Prev As OutPt
    End Class

    ''' <summary>
    ''' Pairs two output points with an offset point.
    ''' </summary>
    Friend Class Join
        Friend OutPt1 As OutPt
        Friend OutPt2 As OutPt
        Friend OffPt As IntPoint
    End Class
End Namespace
