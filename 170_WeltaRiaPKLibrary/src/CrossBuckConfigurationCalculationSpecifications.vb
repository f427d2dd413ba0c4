Public Class CrossBuckConfigurationCalculationSpecifications
    Inherits ACalculationSpecification

#Region "Enumerations"

    Public Enum CrossRailSplitOptions
        SplitTopLeftToBottomRightRail = 0
        SplitBottomLeftToTopRightRail = 1
    End Enum

#End Region

#Region "Attributates"

    Private oCrossRailSplitOption As CrossRailSplitOptions
    Public Shared RegisteredInstances As New List(Of CrossBuckConfigurationCalculationSpecifications)
    ''' <summary>
    ''' Each new instance reads this shared default once, in the constructor. Changing it affects
    ''' only instances created afterwards.
    ''' </summary>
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

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        Me.oCrossRailSplitOption = CrossBuckConfigurationCalculationSpecifications.DefaultCrossRailSplitOption
        ' Each instance stays in the shared list until Dispose removes it, so an undisposed
        ' instance remains referenced.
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
