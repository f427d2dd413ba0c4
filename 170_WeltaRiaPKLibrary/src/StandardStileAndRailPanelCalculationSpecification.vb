' Concrete stile-and-rail panel specification: each instance joins three registries, the base's,
' the panel base's and this type's, and Dispose leaves them in that order.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BusinessLogic

Public Class StandardStileAndRailPanelCalculationSpecification
    Inherits AStileAndRailPanelCalculationSpecification

    Public Shared RegisteredInstances As New List(Of StandardStileAndRailPanelCalculationSpecification)

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        RegisteredInstances.Add(Me)
    End Sub
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        RegisteredInstances.Remove(Me)
    End Sub
End Class
