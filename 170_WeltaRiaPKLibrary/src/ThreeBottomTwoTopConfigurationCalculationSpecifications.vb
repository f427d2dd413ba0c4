''' <summary>
''' Calculation specification for a three-bottom, two-top configuration that owns one inside-glass
''' specification, built in the constructor for the same assigned ADP. The setter replaces it and
''' raises OnPropertyChanged. Dispose runs the base Dispose, then disposes whichever glass
''' specification is currently assigned. It then removes this instance from the shared
''' RegisteredInstances list.
''' </summary>
Public Class ThreeBottomTwoTopConfigurationCalculationSpecifications
    Inherits ACalculationSpecification

#Region "Attributes"

    Private oInsideGlassCalculationSpecifications As StileAndRailGlassPanelCalculationSpecifications
    Public Shared RegisteredInstances As New List(Of ThreeBottomTwoTopConfigurationCalculationSpecifications)

#End Region

#Region "Properties"

    Public Property InsideGlassCalculationSpecifications() As StileAndRailGlassPanelCalculationSpecifications
        Get
            Return oInsideGlassCalculationSpecifications
        End Get
        Set(ByVal value As StileAndRailGlassPanelCalculationSpecifications)
            oInsideGlassCalculationSpecifications = value
            OnPropertyChanged("InsideGlassCalculationSpecifications")
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        Me.oInsideGlassCalculationSpecifications = New StileAndRailGlassPanelCalculationSpecifications(NewAssignedADP)

    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Dispose()

        MyBase.Dispose()

        Me.InsideGlassCalculationSpecifications.Dispose()

        ThreeBottomTwoTopConfigurationCalculationSpecifications.RegisteredInstances.Remove(Me)

    End Sub

#End Region

End Class
