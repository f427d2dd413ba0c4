Option Strict On

Imports WeltaRia.Interface

''' <summary>
''' Represents the foundation of any template measurement which allows an element
''' to be compliant with a particular building standard
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ATemplateMeasurement
    Implements ITemplateMeasurement

#Region " Interface "

    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        sName = String.Empty
        oMeasurementType = MeasurementTypes.NotSpecified
        bLocked = False
        ' NaN marks that no locked value has been set.
        dLockedValue = Double.NaN
        bIsReadOnly = False
        ' The linked list is created once here and never replaced. LinkedMeasurements always
        ' exposes this same instance.
        oLinkedMeasurements = New TemplateMeasurementList
    End Sub

#End Region

#Region " Properties "

    Private sName As String

    ''' <summary>
    ''' Represents the name of the measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Name() As String Implements ITemplateMeasurement.Name
        Get
            Return sName
        End Get
        Set(ByVal value As String)
            ' Each setter raises PropertyChanged only when the value actually changes, so
            ' assigning the current value raises nothing.
            If Not sName = value Then
                sName = value
                OnPropertyChanged("Name")
            End If
        End Set
    End Property

    Private oMeasurementType As MeasurementTypes

    ''' <summary>
    ''' Represents the type of measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MeasurementType() As WeltaRia.MeasurementTypes Implements ITemplateMeasurement.MeasurementType
        Get
            Return oMeasurementType
        End Get
        Set(ByVal value As WeltaRia.MeasurementTypes)
            If Not oMeasurementType = value Then
                oMeasurementType = value
                OnPropertyChanged("MeasurementType")
            End If
        End Set
    End Property

    Private bLocked As Boolean

    ''' <summary>
    ''' Represents whether the value is locked and cannot be changed by a constraint
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Locked() As Boolean Implements ITemplateMeasurement.Locked
        Get
            Return bLocked
        End Get
        Set(ByVal value As Boolean)
            If bLocked <> value Then
                bLocked = value
                OnPropertyChanged("Locked")
            End If
        End Set
    End Property

    Private dLockedValue As Double

    ''' <summary>
    ''' Represents the locked value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LockedValue() As Double Implements ITemplateMeasurement.LockedValue
        Get
            Return dLockedValue
        End Get
        Set(ByVal value As Double)
            ' NaN never compares equal, even to itself. Assigning NaN therefore raises
            ' PropertyChanged every time, even when the stored value is already NaN.
            If Not dLockedValue = value Then
                dLockedValue = value
                OnPropertyChanged("LockedValue")
            End If
        End Set
    End Property

    Private bIsReadOnly As Boolean

    ''' <summary>
    ''' Represents whether the value of the measurement is calculated and read only
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsReadOnly() As Boolean Implements ITemplateMeasurement.IsReadOnly
        Get
            Return bIsReadOnly
        End Get
        Set(ByVal value As Boolean)
            If bIsReadOnly <> value Then
                bIsReadOnly = value
                OnPropertyChanged("IsReadOnly")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the type of measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property TemplateMeasurementType() As TemplateMeasurementTypes Implements ITemplateMeasurement.TemplateMeasurementType
        Get
            ' NotSpecified means no concrete measurement kind. Subclasses override this to
            ' identify themselves.
            Return PKLibrary.TemplateMeasurementTypes.NotSpecified
        End Get
    End Property

    Private oLinkedMeasurements As TemplateMeasurementList

    ''' <summary>
    ''' Represents a collection of additional measurements that must be compliant in order
    ''' to assure the primary measurement is compliant
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LinkedMeasurements() As ITemplateMeasurementList Implements ITemplateMeasurement.LinkedMeasurements
        Get
            Return oLinkedMeasurements
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns the value of the measurement
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetValue() As Double Implements ITemplateMeasurement.GetValue
        ' NaN means no value could be measured. Subclasses fall back to this when their own
        ' scan finds nothing or finds disagreement.
        Return Double.NaN
    End Function

    ''' <summary>
    ''' Raises the Property Changed Event
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        ' Listeners receive this object as the sender and the name of the changed property.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

#End Region

#Region " Events "

    Public Event PropertyChanged(ByVal sender As Object, ByVal EventArgs As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

End Class
