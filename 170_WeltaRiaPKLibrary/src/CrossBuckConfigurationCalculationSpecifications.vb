''' <summary>
''' Calculation specification for a cross-buck configuration, holding the cross-rail split option
''' and optional drawing settings for the rails. The constructor takes the split option from the
''' shared DefaultCrossRailSplitOption, so changing that default affects only instances created
''' afterwards. The constructor also adds the instance to RegisteredInstances, and Dispose removes
''' it after the base Dispose. Setting CrossRailSplitOption raises OnPropertyChanged, while
''' RailDrawingSettings raises nothing. The enum values run 0 to 6 and then 19 to 23, so stored
''' integers must keep those exact numbers.
''' </summary>
Public Class CrossBuckConfigurationCalculationSpecifications
    Inherits ACalculationSpecification

#Region "Enumerations"

    Public Enum CrossRailSplitOptions
        SplitTopLeftToBottomRightRail = 0
        SplitBottomLeftToTopRightRail = 1
        ' Members the PK libraries name (appended).
        BottomLeftToTopRightOnly = 2
        TopLeftToBottomRightOnly = 3
        NotSpecified = 4
        SplitByTopLeftToBottomRightRail = 5
        SplitByBottomLeftToTopRightRail = 6
        ' Members the PK libraries name (appended).
        Diagonal = 19
        Inverse_Diagonal = 20
        Inverse_Rail_Only = 21
        NoSplit = 22
        Rail_Only = 23
    End Enum

#End Region

#Region "Attributates"

    Private oCrossRailSplitOption As CrossRailSplitOptions
    Public Shared RegisteredInstances As New List(Of CrossBuckConfigurationCalculationSpecifications)
    Public Shared DefaultCrossRailSplitOption As CrossRailSplitOptions = CrossRailSplitOptions.SplitBottomLeftToTopRightRail

#End Region

#Region "Properties"


    Public Property CrossRailSplitOption() As CrossRailSplitOptions
        Get
            Return Me.oCrossRailSplitOption
        End Get
        Set(ByVal value As CrossRailSplitOptions)
            Me.oCrossRailSplitOption = value
            OnPropertyChanged("CrossRailSplitOption")
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>How the rails draw (copied onto each rail before it draws); Nothing keeps their own.</summary>
    Public Property RailDrawingSettings As ADPDrawingSettings

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        Me.oCrossRailSplitOption = CrossBuckConfigurationCalculationSpecifications.DefaultCrossRailSplitOption
        RegisteredInstances.Add(Me)
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        RegisteredInstances.Remove(Me)
    End Sub

#End Region


End Class
