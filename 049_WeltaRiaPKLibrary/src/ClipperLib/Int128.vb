' Provides a signed 128-bit integer that the IntPoint sign tests use to multiply and compare
' coordinate products too large for Long. The value is stored in two's complement as a signed high
' word and an unsigned low word. Comparison, addition, negation and conversion to Double all work
' on that pair. Addition and negation carry between the words by hand, so no step relies on
' overflow. The structure is compiled only when CLIPPER_EXPLICIT_CAST is not defined.
#If Not CLIPPER_EXPLICIT_CAST Then

Namespace ClipperLib
    Friend Structure Int128
        Private hi As Long
        Private lo As ULong

        ''' <summary>
        ''' BitConverter copies the bit pattern of _lo into the low word without a checked
        ''' conversion; hi sign-extends it, so −1 becomes all ones in both words.
        ''' </summary>
        Public Sub New(_lo As Long)
            lo = System.BitConverter.ToUInt64(System.BitConverter.GetBytes(_lo), 0)
            If _lo < 0 Then
                hi = -1
            Else
                hi = 0
            End If
        End Sub

        Public Sub New(_hi As Long, _lo As ULong)
            lo = _lo
            hi = _hi
        End Sub

        Public Sub New(val As Int128)
            hi = val.hi
            lo = val.lo
        End Sub


        Public Function IsNegative() As Boolean
            Return hi < 0
        End Function

        Public Shared Operator =(val1 As Int128, val2 As Int128) As Boolean
            If DirectCast(val1, Object) Is DirectCast(val2, Object) Then
                Return True
            ElseIf DirectCast(val1, Object) Is Nothing OrElse DirectCast(val2, Object) Is Nothing Then
                Return False
            End If
            ' Two values are equal only when both words match.
            If val1.hi <> val2.hi OrElse val1.lo <> val2.lo Then
                Return False
            End If
            Return True
        End Operator

        Public Shared Operator <>(val1 As Int128, val2 As Int128) As Boolean
            Return Not (val1 = val2)
        End Operator

        Public Overrides Function Equals(obj As [Object]) As Boolean
            If obj Is Nothing OrElse Not (TypeOf obj Is Int128) Then
                Return False
            End If
            Dim i128 As Int128 = DirectCast(obj, Int128)
            If i128.hi <> hi OrElse i128.lo <> lo Then
                Return False
            End If
            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return hi.GetHashCode() Xor lo.GetHashCode()
        End Function

        Public Shared Operator >(val1 As Int128, val2 As Int128) As Boolean
            ' The signed high words decide first and the unsigned low words break ties, so −1 (hi
            ' −1) sorts below 0 (hi 0).
            If val1.hi <> val2.hi Then
                Return val1.hi > val2.hi
            Else
                Return val1.lo > val2.lo
            End If
        End Operator

        Public Shared Operator <(val1 As Int128, val2 As Int128) As Boolean
            If val1.hi <> val2.hi Then
                Return val1.hi < val2.hi
            Else
                Return val1.lo < val2.lo
            End If
        End Operator

        Public Shared Operator +(lhs As Int128, rhs As Int128) As Int128
            ' The words are added separately, and a carry into hi is detected when the wrapped low
            ' sum ends up below an addend: MaxValue plus 1 wraps to 0, which is below 1.
            lhs.hi += rhs.hi
            lhs.lo = AddWrap(lhs.lo, rhs.lo)
            If lhs.lo < rhs.lo Then
                lhs.hi += 1
            End If
            Return lhs
        End Operator

        ''' <summary>
        ''' Adds modulo 2^64 without tripping an overflow check. Example: MaxValue plus 2 takes the
        ''' first branch and returns 1.
        ''' </summary>
        Private Shared Function AddWrap(x As ULong, y As ULong) As ULong
            If x > ULong.MaxValue - y Then
                Return x - (ULong.MaxValue - y) - 1UL
            End If
            Return x + y
        End Function

        Public Shared Operator -(lhs As Int128, rhs As Int128) As Int128
            Return lhs + (-rhs)
        End Operator

        Public Shared Operator -(val As Int128) As Int128
            ' Two's complement negation inverts both words and adds 1 to the low word; when lo is
            ' 0, that 1 carries into hi, which yields −hi with lo 0.
            If val.lo = 0 Then
                Return New Int128(-val.hi, 0UL)
            End If
            Return New Int128(Not val.hi, (Not val.lo) + 1UL)
        End Operator

        Public Shared Narrowing Operator CType(val As Int128) As Double
            ' Negative values are converted as a negated magnitude; 18446744073709551616.0 is
            ' 2^64, the weight of the high word.
            If val.hi < 0 Then
                If val.lo = 0 Then
                    Return CDbl(val.hi) * 18446744073709551616.0
                Else
                    Return -(CDbl((Not val.lo) + 1UL) + CDbl(Not val.hi) * 18446744073709551616.0)
                End If
            Else
                Return CDbl(val.lo) + CDbl(val.hi) * 18446744073709551616.0
            End If
        End Operator

        Public Shared Function Int128Mul(lhs As Long, rhs As Long) As Int128
            ' Multiplies the magnitudes and restores the sign at the end. Example: 3 and −4 give
            ' 12, which is then negated to −12.
            Dim negate As Boolean = (lhs < 0) <> (rhs < 0)

            If lhs < 0 Then
                lhs = -lhs
            End If
            If rhs < 0 Then
                rhs = -rhs
            End If

            ' Each magnitude is split into 32-bit halves. The cross terms in c are added to the
            ' upper word as c >> 32 and to the lower word as c << 32, with a carry when that lower
            ' sum wraps.
            Dim lhsHi As ULong = CULng(lhs) >> 32
            Dim lhsLo As ULong = CULng(lhs) And &HFFFFFFFFUL
            Dim rhsHi As ULong = CULng(rhs) >> 32
            Dim rhsLo As ULong = CULng(rhs) And &HFFFFFFFFUL
            Dim a As ULong = lhsHi * rhsHi
            Dim b As ULong = lhsLo * rhsLo
            Dim c As ULong = lhsHi * rhsLo + lhsLo * rhsHi

            Dim hi As Long = CLng(a + (c >> 32))
            Dim lo As ULong = AddWrap(c << 32, b)
            If lo < b Then
                hi += 1
            End If
            Dim result As New Int128(hi, lo)

            'nb: new Int128(hi, lo) is 7% faster than using Int128 helper
            If Not negate Then
                Return result
            Else
                ' If the result is supposed to be negative then flip all the bits ...
                Return -result
            End If

        End Function
    End Structure

End Namespace

#End If ' CLIPPER_EXPLICIT_CAST
