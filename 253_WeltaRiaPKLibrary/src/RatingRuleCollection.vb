''' <summary>
''' Plain list of RatingRule objects with no added behaviour.
''' </summary>
Public Class RatingRuleCollection
    Inherits List(Of RatingRule)

    Public Sub New()
    End Sub

End Class
