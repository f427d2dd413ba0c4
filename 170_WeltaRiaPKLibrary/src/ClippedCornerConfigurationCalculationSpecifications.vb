''' <summary>
''' Calculation specification for a clipped-corner configuration that adds nothing to the base
''' except a shared RegisteredInstances list. Dispose removes this instance from that list after the
''' base Dispose runs.
''' </summary>
Public Class ClippedCornerConfigurationCalculationSpecifications
    Inherits ACalculationSpecification

#Region "Attributes"

    Public Shared RegisteredInstances As New List(Of ClippedCornerConfigurationCalculationSpecifications)

#End Region

#Region "Constructors"

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Dispose()
        MyBase.Dispose()

        ClippedCornerConfigurationCalculationSpecifications.RegisteredInstances.Remove(Me)
    End Sub

#End Region

End Class
