Public Class SnRContinuousIntermediateRailParametric
    Inherits SnRIntermediateRailParametric

#Region "Member Variables"
    Private oParentDoorSystem As StileAndRailDoorSystem = Nothing
    Private oInheratingIntermediateRails As New List(Of SnRIntermediateRailParametric)
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        'Call the constructor on our base class
        MyBase.New()

        'Set the drawing setting for this component
        Me.DrawingSettings.LayerName = "Continuous Intermediate Rail"
        Me.DrawingSettings.LayerDrawOrder = 105
        Me.DrawingSettings.SelectionOrder = 105

        'Instantiate the child calculation specifications
        Me.CalculationSpecifications = New StileAndRailContinuousRailCalculationSpecifications(Me)

    End Sub

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)

        MyBase.CopyFromExisting(SourceObject)
        ' TryCast gives Nothing for a source of any other type, and then only the base members are
        ' copied.
        Dim oContinuousIntermediateRail As SnRContinuousIntermediateRailParametric = TryCast(SourceObject, SnRContinuousIntermediateRailParametric)

        If oContinuousIntermediateRail IsNot Nothing Then
            'Set the local variables
            Me.ParentDoorSystem = oContinuousIntermediateRail.ParentDoorSystem
        End If

    End Sub

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        ' This returns a new instance of this exact type, so a clone stays a continuous rail.
        Return New SnRContinuousIntermediateRailParametric
    End Function

#End Region

#Region "IDisposable"
    ''' <summary>
    ''' Dispose of any child disposables and members
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        ' This goes through the property setter, so PropertyChanged is raised while the rail is
        ' being disposed.
        Me.ParentDoorSystem = Nothing
        If Me.oInheratingIntermediateRails IsNot Nothing Then
            Me.oInheratingIntermediateRails.Clear()
        End If
        ' After Dispose, InheratingIntermediateRails returns Nothing instead of an empty list.
        Me.oInheratingIntermediateRails = Nothing
    End Sub
#End Region

#Region "Properties"

    Public Property ParentDoorSystem() As StileAndRailDoorSystem
        Get
            Return oParentDoorSystem
        End Get
        Set(value As StileAndRailDoorSystem)
            oParentDoorSystem = value

            OnPropertyChanged("ParentDoorSystem")
        End Set
    End Property

    Public ReadOnly Property InheratingIntermediateRails() As List(Of SnRIntermediateRailParametric)
        Get
            Return Me.oInheratingIntermediateRails
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRContinuousIntermediateRail
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.SRContinuousIntermediateRail
        End Get
    End Property

    Public Shadows Property CalculationSpecifications() As StileAndRailContinuousRailCalculationSpecifications
        Get
            ' DirectCast throws if the base holds specifications of another type. The constructor
            ' stores the matching type.
            Return DirectCast(MyBase.CalculationSpecifications, StileAndRailContinuousRailCalculationSpecifications)
        End Get
        Set(value As StileAndRailContinuousRailCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal RecalculationDirection As RecalculationDirections)

        'Before we recalculate, reset the shape of ourselves in case we're horizontal
        If Me.OriginalShape <> ExtendedShapes.NotSpecified Then
            ' Unlike the intermediate stile, the shape is reset from OriginalShape whatever the
            ' recalculation direction. When OriginalShape is NotSpecified, the current shape is
            ' kept.
            Me.Shape = Me.OriginalShape
        End If

        'Recalculate ourselves
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Make sure we are in a calculation mode where we want to recalculate 
        'our parent and that everything is in place to support this
        If RecalculationDirection <> RecalculationDirections.FromParent AndAlso Not IsNothing(Me.ParentDoorSystem) Then
            'Recalculate our parent, which will then update each subsequent child
            Me.ParentDoorSystem.Recalculate()
        End If

    End Sub

#End Region

End Class
