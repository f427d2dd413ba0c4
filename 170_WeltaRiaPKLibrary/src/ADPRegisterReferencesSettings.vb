''' <summary>
''' Holds a list of AAdvacnedDrawingParametric references, created empty in the constructor. The
''' read-only property hands out that same list, so callers add and remove items on it directly.
''' </summary>
Public Class ADPRegisterReferencesSettings

#Region "Attributes"

    Private oADPs As List(Of AAdvacnedDrawingParametric)

#End Region

#Region "Properties"

        Public ReadOnly Property ADPs() As List(Of AAdvacnedDrawingParametric)
            Get
                Return Me.oADPs
            End Get
        End Property

#End Region

#Region "Constructors"

        Public Sub New()
            Me.oADPs = New List(Of AAdvacnedDrawingParametric)
        End Sub

#End Region

End Class
