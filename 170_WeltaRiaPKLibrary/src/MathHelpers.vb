Imports ZALDETIA.CommonLibrary

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class MathHelpers

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Because -0.0 = 0 is true, a negative zero is replaced by positive zero; any other
        ''' value is returned unchanged.
        ''' </summary>
        Public Shared Function FixAproximationError(ByVal SourceValue As Double) As Double
            Dim ValueToReturn As Double = SourceValue

            If ValueToReturn = 0 Then
                ValueToReturn = CDbl(0)
            End If

            Return ValueToReturn

        End Function

        'when doing up_down rounding a positive number one way with round away from 0 works
        'but, for negative numbers you have to reverse the rounding method
        'this create problems when say trying to always round up for manufacturing needs
        'this code attempts to address this issue.
        Public Shared Function Round(ByVal SourceValue As Double, ByVal Tolerance As Double, ByVal RoundingDirection As GeneralMath.RoundDirection) As Double
            ' Negative values round with UpFromZero unless the four-argument overload is used.
            Return Round(SourceValue, Tolerance, RoundingDirection, NegativeNumberRoundingOptions.UpFromZero)
        End Function

        ''' <summary>
        ''' Snaps to a multiple of Tolerance. In this body Up holds the multiple nearer zero and
        ''' Down the next one out, and direction Up returns Down. With 5.3 and 0.25 there are
        ''' 21.2 steps, so Up is 5.25 and Down is 5.5: Up gives 5.5, Down gives 5.25 and
        ''' CloserOnUpDown gives 5.25.
        ''' </summary>
        Public Shared Function Round(ByVal SourceValue As Double, ByVal Tolerance As Double, ByVal RoundingDirection As GeneralMath.RoundDirection, ByVal NegativeValueRoundingOption As NegativeNumberRoundingOptions) As Double

            Dim ValueToReturn As Double = SourceValue
            Dim Modulas As Double = System.Math.Round(SourceValue / Tolerance, 9)
            Dim Up As Double
            Dim Down As Double

            ' Exact multiples skip rounding. The step count drops the binary division's
            ' noise, so a decimal multiple such as 0.3 at 0.1 gives exactly 3 steps.
            If (Modulas Mod 1) <> 0 Then

                If Modulas < 0 Then

                    Select Case NegativeValueRoundingOption

                        ' With UpFromZero, -5.3 at 0.25 gives Up -5.25 and Down -5.5, so
                        ' direction Up moves away from zero, as for positive values. UpToZero
                        ' swaps the two.
                        Case NegativeNumberRoundingOptions.UpFromZero
                            Up = System.Math.Truncate(Modulas) * Tolerance
                            Down = (System.Math.Truncate(Modulas) - 1) * Tolerance

                        Case NegativeNumberRoundingOptions.UpToZero
                            Down = System.Math.Truncate(Modulas) * Tolerance
                            Up = (System.Math.Truncate(Modulas) - 1) * Tolerance

                    End Select

                Else
                    Up = System.Math.Truncate(Modulas) * Tolerance
                    Down = (System.Math.Truncate(Modulas) + 1) * Tolerance

                End If

                Select Case RoundingDirection

                    ' A tie goes to Down, the multiple farther from zero for positive input:
                    ' 5.375 at 0.25 returns 5.5.
                    Case GeneralMath.RoundDirection.CloserOnUpDown
                        If System.Math.Abs(SourceValue - Up) < System.Math.Abs(Down - SourceValue) Then
                            ValueToReturn = Up
                        ElseIf System.Math.Abs(SourceValue - Up) > System.Math.Abs(Down - SourceValue) Then
                            ValueToReturn = Down
                        Else
                            'These are equal, pick a default, in this case going down
                            ValueToReturn = Down
                        End If

                    Case GeneralMath.RoundDirection.Down
                        ValueToReturn = Up

                    Case GeneralMath.RoundDirection.Up
                        ValueToReturn = Down

                End Select

            End If

            Return ValidateRounding(ValueToReturn, Tolerance)
        End Function

        ''' <summary>
        ''' Trims Value by cutting its text, not by rounding, to as many decimals as Tolerance
        ''' shows; both are read through Single text. 5.123456 at 0.125 keeps 5.123.
        ''' </summary>
        Private Shared Function ValidateRounding(ByVal Value As Double, ByVal Tolerance As Double) As Double
            Dim StrValue As String = CType(Value, Single).ToString
            Dim StrTolerance As String = CType(Tolerance, Single).ToString
            'Need this function because of weird rounding issue
            ' it works like this.  Because we are rounding the quantity of parts we are generating
            ' in VSA the rounding does too many decimal places, until a fix for the root problem
            ' is found we just trim the result.  Because once the rounding is performed
            ' it can't happen again because the result is no longer evenly divisible by the original tolerance
            ' Got it? 

            'condition 1: value has no decimals, tolerance has
            'return the value
            If Not StrValue.Contains(".") AndAlso StrTolerance.Contains(".") Then
                Return Value

                'condition 2: neither have decimals
                'return the value
            ElseIf Not StrValue.Contains(".") AndAlso Not StrTolerance.Contains(".") Then
                Return Value

                'condition 3: value has decimals
                'compare the length of the radix
                'if equal or less, return original
                'If Greater data needs to be removed
            ElseIf StrValue.Substring(StrValue.IndexOf(".") + 1).Length <= StrTolerance.Substring(StrTolerance.IndexOf(".") + 1).Length Then
                Return Value
            Else
                'determine how much data needs to be removed, and remove it
                'Again we are worried about losing data because we aren't getting the chance
                'to apply the same rounding value twice
                If Not StrTolerance.Contains(".") Then
                    ' A whole-number tolerance keeps the text up to the point, so 5.25 at 1
                    ' gives 5.
                    Return Double.Parse(StrValue.Substring(0, StrValue.IndexOf(".") + 1))
                Else
                    Return Double.Parse(StrValue.Substring(0, StrValue.IndexOf(".") + StrTolerance.Length - 1))
                End If

            End If


        End Function


        'Decided to keep the old code because it's very widely used
        'and users don't get to choose this rounding code it's what
        'they get if they choose fixed size rounding for fractional feet and inches
        Public Shared Function Round(ByVal SourceValue As Single, ByVal Tolerance As Single, ByVal RoundingDirection As GeneralMath.RoundDirection) As Single
            ' Widens to Double, rounds, then narrows back, so results carry Single precision.
            Return Round(SourceValue, Tolerance, RoundingDirection, NegativeNumberRoundingOptions.UpFromZero)
        End Function

        Public Shared Function Round(ByVal SourceValue As Single, ByVal Tolerance As Single, ByVal RoundingDirection As GeneralMath.RoundDirection, ByVal NegativeValueRoundingOption As NegativeNumberRoundingOptions) As Single
            Return CType(Round(CType(SourceValue, Double), CType(Tolerance, Double), RoundingDirection, NegativeValueRoundingOption), Single)
        End Function

        Public Shared Function ConvertRadiansToDegrees(ByVal RadianValue As Double) As Double
            Return RadianValue * (180 / Math.PI)
        End Function

        Public Shared Function ConvertDegreesToRadians(ByVal DegreeValue As Double) As Double
            Return DegreeValue * (Math.PI / 180)
        End Function

        Public Shared Function CalcuatePerimeter(ByVal Width As Double, ByVal Height As Double) As Double
            Return Width * 2 + Height * 2
        End Function

        Public Shared Function CalculateArea(ByVal Width As Double, ByVal Height As Double) As Double
            'Calculates the area of the rectangle.  Result expressed in square inches
            Return Width * Height
        End Function

        Public Shared Function CalculateSqFtArea(ByVal WidthInInches As Double, ByVal HeightInInches As Double) As Double
            'Takes Values in inches, turns into Sq Ft (1 Sq Ft equals 144 square inches)
            Return CalculateArea(WidthInInches, HeightInInches) / 144
        End Function

        ''' <summary>
        ''' Width plus height: 36 by 48 gives 84.
        ''' </summary>
        Public Shared Function CalculateUnitedInch(ByVal Width As Double, ByVal Height As Double) As Double
            Return Width + Height
        End Function

        ''' <summary>
        ''' The unknown side is marked by passing Double.Epsilon, so a real 0 is not read as
        ''' unknown. A = Epsilon, B = 3, C = 5 returns 4. With no marker the result is -1, and a
        ''' leg longer than C gives NaN.
        ''' </summary>
        Public Shared Function SolvePythagorian(ByVal A As Double, ByVal B As Double, ByVal C As Double) As Double
            If A = Double.Epsilon Then
                If Not IsNothing(B) And Not IsNothing(C) Then
                    Return Math.Sqrt((C ^ 2) - (B ^ 2))
                End If
            ElseIf B = Double.Epsilon Then
                If Not IsNothing(A) And Not IsNothing(C) Then
                    Return Math.Sqrt((C ^ 2) - (A ^ 2))
                End If
            ElseIf C = Double.Epsilon Then
                If Not IsNothing(A) And Not IsNothing(B) Then
                    Return Math.Sqrt((A ^ 2) + (B ^ 2))
                End If
            End If

            Return -1
        End Function

    End Class

End Class
