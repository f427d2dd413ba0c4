' Orders RatingRule items by RequirementWeight, ascending or descending as chosen at construction.
Imports System.Collections.Generic

Public Class SortRatingRuleByWeight
    Implements IComparer(Of RatingRule)

    Private _RatingSortOrder As RatingSortOrder

    Public Sub New(ByVal SortOrder As RatingSortOrder)
        _RatingSortOrder = SortOrder
    End Sub
    ''' <summary>
    ''' Equal weights return 0. With weights 1 and 3, Ascending returns -1 so 1 sorts first, and
    ''' Descending returns 1 so 3 sorts first.
    ''' </summary>
    Public Function Compare(ByVal x As RatingRule, ByVal y As RatingRule) As Integer Implements System.Collections.Generic.IComparer(Of RatingRule).Compare
        If x.RequirementWeight = y.RequirementWeight Then
            Return 0
        Else

            Select Case _RatingSortOrder
                Case Is = RatingSortOrder.Ascending
                    If (x.RequirementWeight < y.RequirementWeight) Then
                        Return -1
                    Else
                        Return 1
                    End If
                Case Is = RatingSortOrder.Descending
                    If (x.RequirementWeight < y.RequirementWeight) Then
                        Return 1
                    Else
                        Return -1
                    End If

                ' An unrecognised sort order treats every pair as equal, whereas the
                ' comparison-type comparer falls back to descending.
                Case Else
                    Return 0

            End Select
        End If
    End Function
End Class
