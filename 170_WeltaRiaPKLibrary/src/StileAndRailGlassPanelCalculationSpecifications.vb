' Adds DLO offsets and a DLO offsetting type on top of the stile-and-rail panel settings, with
' defaults taken from shared fields, and registers each instance in a third list.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BusinessLogic

Public Class StileAndRailGlassPanelCalculationSpecifications
    Inherits AStileAndRailPanelCalculationSpecification

    ''' <summary>
    ''' The underlying values are 0, 1, 2, 6 and 7; 3 to 5 are unnamed, so stored numbers must keep
    ''' these exact values.
    ''' </summary>
    Public Enum DLOOffsettingTypes
        FromPanel
        FromGlass
        FromBeadingDetail
        ' Members the PK libraries name (appended).
        Automated = 6
        Manual = 7
    End Enum

    ''' <summary>
    ''' Field initializers read the shared defaults as each instance is built, so reassigning a
    ''' default affects only later instances.
    ''' </summary>
    Private oDLOOffsets As OffsetSettings = DefaultDLOOffset.Clone
    Private oDLOOffsettingType As DLOOffsettingTypes = DefaultDLOOffsettingType

    Public Shared RegisteredInstances As New List(Of StileAndRailGlassPanelCalculationSpecifications)
    Public Shared DefaultDLOOffset As New OffsetSettings(0, 0, 0, 0)
    Public Shared DefaultDLOOffsettingType As DLOOffsettingTypes = DLOOffsettingTypes.FromBeadingDetail

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        RegisteredInstances.Add(Me)
    End Sub
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        RegisteredInstances.Remove(Me)
    End Sub

    Public Property DLOOffsets() As OffsetSettings
        Get
            Return oDLOOffsets
        End Get
        Set(ByVal value As OffsetSettings)
            oDLOOffsets = value
            OnPropertyChanged("DLOOffsets")
        End Set
    End Property
    Public Property DLOOffsettingType() As DLOOffsettingTypes
        Get
            Return oDLOOffsettingType
        End Get
        Set(ByVal value As DLOOffsettingTypes)
            oDLOOffsettingType = value
            OnPropertyChanged("DLOOffsettingType")
        End Set
    End Property

End Class
