''' <summary>
''' Holds a list of parametric drawing objects, returned by reference so callers add and remove
''' items directly.
''' </summary>
Public Class ADPRegisterReferencesSettings
    Private oADPs As New Generic.List(Of AAdvacnedDrawingParametric)
    Public ReadOnly Property ADPs() As Generic.List(Of AAdvacnedDrawingParametric)
        Get
            Return Me.oADPs
        End Get
    End Property
End Class
