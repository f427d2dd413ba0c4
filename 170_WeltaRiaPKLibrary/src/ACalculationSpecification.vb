' Holds calculation settings tied to one AAdvacnedDrawingParametric and keeps every live instance
' in a shared registry from construction until Dispose. Cloning runs in two steps:
' GetClonedInstance makes a fresh object bound to the same AssignedADP, then CopyFromExisting
' copies the settings from the source onto it. Changes to ParallelingRadiusDrawingType are
' announced through PropertyChanged, so copying during a clone also raises that event on the new
' object.
Imports System.ComponentModel
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BusinessLogic

Public MustInherit Class ACalculationSpecification
    Implements ICalculationSpecification, INotifyPropertyChanged, IDisposable, ICloneable
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private oAssignedADP As AAdvacnedDrawingParametric = Nothing
    Private oParallelingRadiusDrawingType As ParallelingRadiusDrawingTypes = ParallelingRadiusDrawingTypes.OffsetCenterPoint

    Public Enum ParallelingRadiusDrawingTypes
        OffsetCenterPoint
        OffsetRadius
    End Enum

    ''' <summary>
    ''' Shared by all instances and all subclasses. The constructor adds each new object and Dispose
    ''' removes it, so an object stays listed, and referenced, until Dispose is called.
    ''' </summary>
    Public Shared RegisteredInstances As New List(Of ACalculationSpecification)

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        oAssignedADP = NewAssignedADP
        RegisteredInstances.Add(Me)
    End Sub
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        RegisteredInstances.Remove(Me)
    End Sub
    Private Function CloneInterface() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
    ''' <summary>
    ''' The order matters: the instance must exist before CopyFromExisting can fill it. A subclass
    ''' with extra state overrides both GetClonedInstance and CopyFromExisting so the copy has its
    ''' own type and carries its own fields.
    ''' </summary>
    Public Overridable Function Clone() As ACalculationSpecification Implements ICalculationSpecification.Clone
        Dim oNewStandardCalculationSpecification As ACalculationSpecification = GetClonedInstance()
        oNewStandardCalculationSpecification.CopyFromExisting(Me)
        Return oNewStandardCalculationSpecification
    End Function
    ''' <summary>
    ''' The new instance Clone copies into: a StandardCalculationSpecifications here, the subclass's own type where it
    ''' overrides this.
    ''' </summary>
    Protected Overridable Function GetClonedInstance() As ACalculationSpecification
        Return New StandardCalculationSpecifications(AssignedADP)
    End Function
    ''' <summary>
    ''' Copies only ParallelingRadiusDrawingType. It goes through the property setter, so the target
    ''' raises PropertyChanged.
    ''' </summary>
    Public Overridable Sub CopyFromExisting(ByVal SourceObject As ACalculationSpecification) Implements ICalculationSpecification.CopyFromExisting
        ParallelingRadiusDrawingType = SourceObject.ParallelingRadiusDrawingType
    End Sub

    Public ReadOnly Property AssignedADP() As AAdvacnedDrawingParametric Implements ICalculationSpecification.AssignedADP
        Get
            Return oAssignedADP
        End Get
    End Property
    Public Property ParallelingRadiusDrawingType() As ParallelingRadiusDrawingTypes Implements ICalculationSpecification.ParallelingRadiusDrawingType
        Get
            Return oParallelingRadiusDrawingType
        End Get
        Set(ByVal value As ParallelingRadiusDrawingTypes)
            oParallelingRadiusDrawingType = value
            OnPropertyChanged("ParallelingRadiusDrawingType")
        End Set
    End Property

    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

End Class
