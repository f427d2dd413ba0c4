''' <summary>
''' Calculation specification for a wood panel, holding raised-panel offsets keyed by integer, the
''' offsetting type and optional drawing settings for the raised detail. The offsetting type
''' defaults to SequentiallyFromPanel. Its enum values run 0 to 3 implicitly, then OffsetFromDefault
''' jumps to 6. Replacing the offsets dictionary or the type raises OnPropertyChanged, but editing
''' entries in the existing dictionary does not, and RaisedDetailDrawingSettings raises nothing. The
''' constructor adds each instance to RegisteredInstances, and Dispose removes it after the base
''' Dispose.
''' </summary>
Public Class StileAndRailWoodPanelCalculationSpecifications
    Inherits AStileAndRailPanelCalculationSpecification

#Region "Enumerations"

    Public Enum RaisedPanelOffsettingTypes
        FromPanel
        FromGlass
        SequentiallyFromPanel
        SequentiallyFromGlass
        ' Members the PK libraries name (appended).
        OffsetFromDefault = 6
    End Enum

#End Region

#Region "Attributes"

    Private oRaisedPanelOffsets As New Dictionary(Of Integer, OffsetSettings)
    Private oRaisedPanelOffsettingType As RaisedPanelOffsettingTypes = RaisedPanelOffsettingTypes.SequentiallyFromPanel

    Public Shared RegisteredInstances As New List(Of StileAndRailWoodPanelCalculationSpecifications)

#End Region

#Region "Properties"

    ''' <summary>How the raised detail draws; Nothing draws it as the panel.</summary>
    Public Property RaisedDetailDrawingSettings As ADPDrawingSettings

    Public Property RaisedPanelOffsets() As Dictionary(Of Integer, OffsetSettings)
        Get
            Return Me.oRaisedPanelOffsets
        End Get
        Set(ByVal value As Dictionary(Of Integer, OffsetSettings))
            Me.oRaisedPanelOffsets = value
            OnPropertyChanged("RaisedPanelOffsets")
        End Set
    End Property

    Public Property RaisedPanelOffsettingType() As RaisedPanelOffsettingTypes
        Get
            Return Me.oRaisedPanelOffsettingType
        End Get
        Set(ByVal value As RaisedPanelOffsettingTypes)
            Me.oRaisedPanelOffsettingType = value
            OnPropertyChanged("RaisedPanelOffsettingType")
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)

        MyBase.New(NewAssignedADP)

        StileAndRailWoodPanelCalculationSpecifications.RegisteredInstances.Add(Me)

    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        StileAndRailWoodPanelCalculationSpecifications.RegisteredInstances.Remove(Me)
    End Sub

#End Region

End Class
