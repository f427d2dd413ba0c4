''' <summary>
''' Calculation specification for an intermediate rail that adds no settings of its own. The
''' constructor adds each instance to the shared RegisteredInstances list after the base
''' constructor, and Dispose removes it after the base Dispose.
''' </summary>
Public Class StileAndRailIntermediateRailCalculationSpecifications
    Inherits AStileAndRailPanelCalculationSpecification

#Region "Attributes"

    Public Shared RegisteredInstances As New List(Of StileAndRailIntermediateRailCalculationSpecifications)

#End Region

#Region "Constructors"

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)

        MyBase.New(NewAssignedADP)

        StileAndRailIntermediateRailCalculationSpecifications.RegisteredInstances.Add(Me)

    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Dispose()

        MyBase.Dispose()

        StileAndRailIntermediateRailCalculationSpecifications.RegisteredInstances.Remove(Me)

    End Sub

#End Region

End Class
