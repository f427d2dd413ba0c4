' Concrete default specification that adds nothing but a registry of its own; each instance sits
' in this list and the base list, and Dispose clears both.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BusinessLogic

Public Class StandardCalculationSpecifications
    Inherits ACalculationSpecification

    Public Shared RegisteredInstances As New List(Of StandardCalculationSpecifications)

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        RegisteredInstances.Add(Me)
    End Sub
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        RegisteredInstances.Remove(Me)
    End Sub
End Class
