' Holds arrays of assigned and intermediate parametrics; AssignedItemCount returns the assigned
' array's length and throws NullReferenceException if that array has not been set.
Imports DorroTo.RenderControl

#Region " Intermediate Item Grid "

Public Class IntermediateItemGridParametric
    Inherits AAdvacnedDrawingParametric

#Region " Declarations "

    Private oAssignedParametrics() As AAdvacnedDrawingParametric
    Private oIntermediateParametrics() As AAdvacnedDrawingParametric

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region " Public Properties "

    Public ReadOnly Property AssignedItemCount() As Integer
        Get
            Return oAssignedParametrics.Length
        End Get
    End Property

#End Region

End Class

#End Region
