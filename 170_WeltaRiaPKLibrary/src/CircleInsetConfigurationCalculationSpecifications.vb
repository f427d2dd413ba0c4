''' <summary>
''' Pairs a wood panel specification and an inner glass panel specification for a circle inset, both
''' built in the constructor from the same parametric drawing object passed to the base class. Both
''' can be replaced through properties, but only the glass swap raises a change notification. A
''' shared list can track instances, and Dispose tears down the base and both child specifications
''' before removing the instance from that list.
''' </summary>
Public Class CircleInsetConfigurationCalculationSpecifications
    Inherits ACalculationSpecification

#Region "Attributes"

    Private oWoodPanelSpecifications As StileAndRailWoodPanelCalculationSpecifications
    Private oInsideGlassCalculationSpecifications As StileAndRailGlassPanelCalculationSpecifications
    ''' <summary>
    ''' Shared by every instance; Dispose removes the instance, but this class never adds to it.
    ''' </summary>
    Public Shared RegisteredInstances As New List(Of CircleInsetConfigurationCalculationSpecifications)


#End Region

#Region "Properties"

    Public Property WoodPanelSpecifications() As StileAndRailWoodPanelCalculationSpecifications
        Get
            Return oWoodPanelSpecifications
        End Get
        Set(ByVal value As StileAndRailWoodPanelCalculationSpecifications)
            oWoodPanelSpecifications = value
        End Set
    End Property

    Public Property InsideGlassCalculationSpecifications() As StileAndRailGlassPanelCalculationSpecifications
        Get
            Return oInsideGlassCalculationSpecifications
        End Get
        Set(ByVal value As StileAndRailGlassPanelCalculationSpecifications)
            oInsideGlassCalculationSpecifications = value
            ' The name string must match the property name exactly for change listeners to
            ' recognise it.
            OnPropertyChanged("InsideGlassCalculationSpecifications")
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)

        Me.oWoodPanelSpecifications = New StileAndRailWoodPanelCalculationSpecifications(NewAssignedADP)
        Me.oInsideGlassCalculationSpecifications = New StileAndRailGlassPanelCalculationSpecifications(NewAssignedADP)

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Disposes the base first, then the glass and wood panel specifications, then removes this instance from
    ''' RegisteredInstances. List.Remove does nothing if the instance is absent.
    ''' </summary>
    Public Overrides Sub Dispose()

        MyBase.Dispose()

        ' Disposes whatever was last assigned through the property, not necessarily the object the
        ' constructor built.
        Me.InsideGlassCalculationSpecifications.Dispose()

        Me.WoodPanelSpecifications.Dispose()

        CircleInsetConfigurationCalculationSpecifications.RegisteredInstances.Remove(Me)

    End Sub

#End Region

End Class
