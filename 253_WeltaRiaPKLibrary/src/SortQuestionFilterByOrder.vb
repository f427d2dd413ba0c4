' Orders RatingQuestionFilter items by QuestionOrder, ascending or descending as chosen at
' construction, for use with sorting calls.
Imports System.Collections.Generic

Public Class SortQuestionFilterByOrder
    Implements IComparer(Of RatingQuestionFilter)

    Private _RatingSortOrder As RatingSortOrder

    Public Sub New(ByVal SortOrder As RatingSortOrder)
        _RatingSortOrder = SortOrder
    End Sub
    ''' <summary>
    ''' Equal orders return 0 before the direction is looked at. With orders 2 and 5, Ascending
    ''' returns -1 so 2 sorts first, and Descending returns 1 so 5 sorts first.
    ''' </summary>
    Public Function Compare(ByVal x As RatingQuestionFilter, ByVal y As RatingQuestionFilter) As Integer Implements System.Collections.Generic.IComparer(Of RatingQuestionFilter).Compare
        If x.QuestionOrder = y.QuestionOrder Then
            Return 0
        Else

            Select Case _RatingSortOrder
                Case Is = RatingSortOrder.Ascending
                    If (x.QuestionOrder < y.QuestionOrder) Then
                        Return -1
                    Else
                        Return 1
                    End If
                Case Is = RatingSortOrder.Descending
                    If (x.QuestionOrder < y.QuestionOrder) Then
                        Return 1
                    Else
                        Return -1
                    End If

                ' Any other sort order value makes every pair compare as equal.
                Case Else
                    Return 0

            End Select
        End If
    End Function
End Class
