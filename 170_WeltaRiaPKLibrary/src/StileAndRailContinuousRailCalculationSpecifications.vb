''' <summary>
''' Calculation specification for a continuous rail in a stile-and-rail panel, holding horizontal
''' and vertical bounds options that start as EdgeOfOuterOpenings and MinimumOpeningBounds. The
''' constructor adds each instance to the shared RegisteredInstances list, and Dispose removes it
''' after the base Dispose. CopyFromExisting copies the base state, then the two options only when
''' the source is this same type; it writes the fields directly, so no change notification fires for
''' them. Clone creates a new, registered instance for the same AssignedADP and copies this one into
''' it. Because it is Shadows, Clone is reached only through a reference of this type.
''' </summary>
Public Class StileAndRailContinuousRailCalculationSpecifications
    Inherits AStileAndRailPanelCalculationSpecification

#Region "Enumerations"

    Public Enum RailHorizontalBoundsOptions
        EdgeOfFrame = 0
        EdgeOfOuterOpenings = 1
    End Enum

    Public Enum RailVerticalBoundsOptions
        EdgeOfFrame = 0
        MinimumOpeningBounds = 1
    End Enum

#End Region

#Region "Attributes"

    Private oRailHorizontalBoundsOption As RailHorizontalBoundsOptions
    Private oRailVerticalBoundsOption As RailVerticalBoundsOptions
    Public Shared RegisteredInstances As New List(Of StileAndRailContinuousRailCalculationSpecifications)

#End Region

#Region "Properties"


    Public Property RailHorizontalBoundsOption() As RailHorizontalBoundsOptions
        Get
            Return Me.oRailHorizontalBoundsOption
        End Get
        Set(ByVal value As RailHorizontalBoundsOptions)
            Me.oRailHorizontalBoundsOption = value
            OnPropertyChanged("RailHorizontalBoundsOption")
        End Set
    End Property

    Public Property RailVerticalBoundsOption() As RailVerticalBoundsOptions
        Get
            Return Me.oRailVerticalBoundsOption
        End Get
        Set(ByVal value As RailVerticalBoundsOptions)
            Me.oRailVerticalBoundsOption = value
            OnPropertyChanged("RailVerticalBoundsOption")
        End Set
    End Property

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As ACalculationSpecification)

        MyBase.CopyFromExisting(SourceObject)

        If TypeOf SourceObject Is StileAndRailContinuousRailCalculationSpecifications Then
            Dim oSource As StileAndRailContinuousRailCalculationSpecifications = SourceObject
            Me.oRailHorizontalBoundsOption = oSource.oRailHorizontalBoundsOption
            Me.oRailVerticalBoundsOption = oSource.oRailVerticalBoundsOption
        End If

    End Sub

#End Region

#Region "Constructors"

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        Me.oRailHorizontalBoundsOption = RailHorizontalBoundsOptions.EdgeOfOuterOpenings
        Me.oRailVerticalBoundsOption = RailVerticalBoundsOptions.MinimumOpeningBounds
        RegisteredInstances.Add(Me)
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        RegisteredInstances.Remove(Me)
    End Sub

    Public Shadows Function Clone() As StileAndRailContinuousRailCalculationSpecifications
        Dim oClone As New StileAndRailContinuousRailCalculationSpecifications(Me.AssignedADP)
        oClone.CopyFromExisting(Me)
        Return oClone
    End Function

#End Region

End Class
