' Compares RatingRule items on two or three rating values, in a priority chosen at construction:
' negative then positive, positive then negative, or overall first with one of those orders as
' tie-breakers. Each level compares one value and moves to the next only when the two values are
' equal. Ascending puts smaller values first, and every other sort order value is treated as
' descending. Pairs equal on all keys, and comparison types outside the four handled, return 0.
Imports System.Collections.Generic

Public Class SortRatingRuleByComparisonType
    Implements System.Collections.Generic.IComparer(Of RatingRule)

    ''' <summary>
    ''' Direction; Ascending is the only value tested, and all other values sort descending.
    ''' </summary>
    Private _RatingSortOrder As RatingSortOrder
    ''' <summary>
    ''' Selects which rating values are compared and in what priority.
    ''' </summary>
    Private _ecomparisonOrder As RatingComparisonType

    ''' <summary>
    ''' New comparison sort object 
    ''' Sort order will default to RatingSortOrder.Ascending
    ''' </summary>
    ''' <param name="ComparisonOrder"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ComparisonOrder As RatingComparisonType)
        ' Only the comparison type is assigned here. The sort order field keeps its uninitialised
        ' enum value, and Compare treats that value as descending unless it is Ascending.
        _ecomparisonOrder = ComparisonOrder
    End Sub


    ''' <summary>
    ''' New comparison sort object 
    ''' </summary>
    ''' <param name="ComparisonOrder"></param>
    ''' <param name="SortOrder"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ComparisonOrder As RatingComparisonType, ByVal SortOrder As RatingSortOrder)
        ' Sets both the key priority and the direction.
        _ecomparisonOrder = ComparisonOrder
        _RatingSortOrder = SortOrder

    End Sub

    ''' <summary>
    ''' Only the negative, positive and overall rating values are read. x and y must not be Nothing,
    ''' because their properties are read without a check.
    ''' </summary>
    Public Function Compare(ByVal x As RatingRule, ByVal y As RatingRule) As Integer Implements IComparer(Of RatingRule).Compare


        ' Each case returns from inside its branches; a comparison type that matches none of the
        ' cases drops through to the final Return 0.
        Select Case _ecomparisonOrder
            Case Is = RatingComparisonType.NegativeThenPositive
                ' Example with Ascending: x with negative 3 and positive 1 against y with negative
                ' 3 and positive 4 ties on the negatives, then 1 < 4 returns -1 so x sorts first;
                ' Descending returns 1 instead.
                If x.NegativeRatingValue = y.NegativeRatingValue Then
                    'Negative Ratings are equal
                    'Test The Positives
                    If x.PositiveRatingValue = y.PositiveRatingValue Then
                        Return 0
                    Else
                        Select Case _RatingSortOrder
                            Case Is = RatingSortOrder.Ascending
                                If (x.PositiveRatingValue < y.PositiveRatingValue) Then
                                    Return -1
                                Else
                                    Return 1
                                End If
                            ' Same test with the signs flipped, so larger positive values sort
                            ' first.
                            Case Else  'Default to Descending
                                If (x.PositiveRatingValue < y.PositiveRatingValue) Then
                                    Return 1
                                Else
                                    Return -1
                                End If

                        End Select
                    End If

                ElseIf x.NegativeRatingValue > y.NegativeRatingValue Then
                    ' x has the larger negative value, so it sorts after y when ascending and
                    ' before y otherwise.
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return 1

                        Case Else  'Default to Descending
                            Return -1
                    End Select

                ElseIf x.NegativeRatingValue < y.NegativeRatingValue Then
                    ' x has the smaller negative value, so it sorts before y when ascending and
                    ' after y otherwise.
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return -1

                        Case Else  'Default to Descending
                            Return 1
                    End Select

                End If
            ' Mirror of the previous case, with positive as the primary key and negative as the
            ' tie-breaker.
            Case Is = RatingComparisonType.PositiveThenNegative
                If x.PositiveRatingValue = y.PositiveRatingValue Then
                    'Positive Ratings are equal
                    'Test The Negatives
                    If x.NegativeRatingValue = y.NegativeRatingValue Then
                        Return 0
                    Else
                        Select Case _RatingSortOrder
                            Case Is = RatingSortOrder.Ascending
                                If (x.NegativeRatingValue < y.NegativeRatingValue) Then
                                    Return -1
                                Else
                                    Return 1
                                End If
                            Case Else  'Default to Descending
                                If (x.NegativeRatingValue < y.NegativeRatingValue) Then
                                    Return 1
                                Else
                                    Return -1
                                End If

                        End Select
                    End If

                ElseIf x.PositiveRatingValue > y.PositiveRatingValue Then
                    ' Larger positive value first decides the order; positive 5 against 2 returns
                    ' 1 when ascending and -1 when descending.
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return 1

                        Case Else  'Default to Descending
                            Return -1
                    End Select

                ElseIf x.PositiveRatingValue < y.PositiveRatingValue Then
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return -1

                        Case Else  'Default to Descending
                            Return 1
                    End Select

                End If

            ' The overall value decides first. Only on a tie do the negative and then the positive
            ' values decide, exactly as in NegativeThenPositive.
            Case Is = RatingComparisonType.OverallNegativePositive

                If x.OverallRatingValue = y.OverallRatingValue Then

                    If x.NegativeRatingValue = y.NegativeRatingValue Then
                        'Negative Ratings are equal
                        'Test The Positives
                        If x.PositiveRatingValue = y.PositiveRatingValue Then
                            Return 0
                        Else
                            Select Case _RatingSortOrder
                                Case Is = RatingSortOrder.Ascending
                                    If (x.PositiveRatingValue < y.PositiveRatingValue) Then
                                        Return -1
                                    Else
                                        Return 1
                                    End If
                                Case Else  'Default to Descending
                                    If (x.PositiveRatingValue < y.PositiveRatingValue) Then
                                        Return 1
                                    Else
                                        Return -1
                                    End If

                            End Select
                        End If

                    ElseIf x.NegativeRatingValue > y.NegativeRatingValue Then
                        Select Case _RatingSortOrder
                            Case Is = RatingSortOrder.Ascending
                                Return 1

                            Case Else  'Default to Descending
                                Return -1
                        End Select

                    ElseIf x.NegativeRatingValue < y.NegativeRatingValue Then
                        Select Case _RatingSortOrder
                            Case Is = RatingSortOrder.Ascending
                                Return -1

                            Case Else  'Default to Descending
                                Return 1
                        End Select

                    End If

                ElseIf (x.OverallRatingValue > y.OverallRatingValue) Then
                    ' Overall 10 against 7 returns 1 when ascending and -1 when descending.
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return 1

                        Case Else  'Default to Descending
                            Return -1
                    End Select

                ElseIf (x.OverallRatingValue < y.OverallRatingValue) Then
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return -1

                        Case Else  'Default to Descending
                            Return 1
                    End Select


                End If


            ' The overall value decides first, then positive, then negative, matching
            ' PositiveThenNegative for the tie-breakers.
            Case Is = RatingComparisonType.OverallPositiveNegative
                If x.OverallRatingValue = y.OverallRatingValue Then

                    If x.PositiveRatingValue = y.PositiveRatingValue Then
                        'Positive Ratings are equal
                        'Test The Negatives
                        If x.NegativeRatingValue = y.NegativeRatingValue Then
                            Return 0
                        Else
                            Select Case _RatingSortOrder
                                Case Is = RatingSortOrder.Ascending
                                    If (x.NegativeRatingValue < y.NegativeRatingValue) Then
                                        Return -1
                                    Else
                                        Return 1
                                    End If
                                Case Else  'Default to Descending
                                    If (x.NegativeRatingValue < y.NegativeRatingValue) Then
                                        Return 1
                                    Else
                                        Return -1
                                    End If

                            End Select
                        End If

                    ElseIf x.PositiveRatingValue > y.PositiveRatingValue Then
                        Select Case _RatingSortOrder
                            Case Is = RatingSortOrder.Ascending
                                Return 1

                            Case Else  'Default to Descending
                                Return -1
                        End Select

                    ElseIf x.PositiveRatingValue < y.PositiveRatingValue Then
                        Select Case _RatingSortOrder
                            Case Is = RatingSortOrder.Ascending
                                Return -1

                            Case Else  'Default to Descending
                                Return 1
                        End Select

                    End If

                ElseIf (x.OverallRatingValue > y.OverallRatingValue) Then
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return 1

                        Case Else  'Default to Descending
                            Return -1
                    End Select

                ElseIf (x.OverallRatingValue < y.OverallRatingValue) Then
                    ' The smaller overall value sorts before the other when ascending and after it
                    ' otherwise.
                    Select Case _RatingSortOrder
                        Case Is = RatingSortOrder.Ascending
                            Return -1

                        Case Else  'Default to Descending
                            Return 1
                    End Select

                End If

        End Select

        ' Reached for a comparison type that no case handles, or if none of a branch's equal,
        ' greater or less tests holds for the values.
        Return 0

    End Function
End Class
