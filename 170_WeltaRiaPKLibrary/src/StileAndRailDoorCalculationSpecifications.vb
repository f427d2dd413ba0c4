' Holds the door-level frame offsets and interlock widths on top of the base settings, and
' registers each instance in this type's list as well. Each setter replaces the stored value and
' raises PropertyChanged unconditionally.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BusinessLogic

Public Class StileAndRailDoorCalculationSpecifications
    Inherits ACalculationSpecification

    Private oFrameToInsideFrameOffsets As New OffsetSettings(4 / 8, 4 / 8, 4 / 8, 4 / 8)
    ''' <summary>
    ''' 1.5 / 2 is 0.75 on each side; the inside-frame default is 0.5.
    ''' </summary>
    Private oFrameToSlabOffsets As New OffsetSettings(1.5 / 2, 1.5 / 2, 1.5 / 2, 1.5 / 2)
    ''' <summary>
    ''' Nothing until assigned, so readers must allow for a missing array.
    ''' </summary>
    Private oInterlockWidths() As Double

    Public Shared RegisteredInstances As New List(Of StileAndRailDoorCalculationSpecifications)

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        RegisteredInstances.Add(Me)
    End Sub
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        RegisteredInstances.Remove(Me)
    End Sub

    ''' <summary>
    ''' Declared without a type, so it is an Object property and will take any value.
    ''' </summary>
    Public Property FrameToInsideFrameOffsets
        Get
            Return oFrameToInsideFrameOffsets
        End Get
        Set(ByVal value)
            oFrameToInsideFrameOffsets = value
            OnPropertyChanged("FrameToInsideFrameOffsets")
        End Set
    End Property
    Public Property FrameToSlabOffsets() As OffsetSettings
        Get
            Return oFrameToSlabOffsets
        End Get
        Set(ByVal value As OffsetSettings)
            oFrameToSlabOffsets = value
            OnPropertyChanged("FrameToSlabOffsets")
        End Set
    End Property
    Public Property InterlockWidths() As Double()
        Get
            Return oInterlockWidths
        End Get
        Set(ByVal value As Double())
            oInterlockWidths = value
            OnPropertyChanged("InterlockWidths")
        End Set
    End Property

End Class
