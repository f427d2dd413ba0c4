Imports System.ComponentModel
Imports WeltaRia.Interface

''' <summary>
''' Class personality for Dimensioning Template recalculate error
''' </summary>
Public Class DimensioningTemplateRecalculateError
    Inherits ADimensioningTemplateRecalculateError
    'class itself is empty, properties are defined in Abstract Class

End Class

''' <summary>
''' Abstract class for defining properties for dimensioning template
''' </summary>
Public MustInherit Class ADimensioningTemplateRecalculateError
    Implements IDimensioningTemplateRecalculateError
    'Implement INotifyPropertyChanged interface 
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region "Constructors"
    ''' <summary>
    ''' Sets the field directly, so construction raises no PropertyChanged.
    ''' </summary>
    Public Sub New()
        sMessage = String.Empty
    End Sub
    Public Sub New(ByVal NewMessage As String)
        ' Runs first so sMessage is initialised before the Message setter compares against it.
        Me.New()
        Message = NewMessage
    End Sub
#End Region


#Region "Fields"
    Private sMessage As String
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets message for this recalculate error instance
    ''' </summary>
    Public Property Message() As String Implements IDimensioningTemplateRecalculateError.Message
        Get
            Return sMessage
        End Get
        Set(ByVal value As String)
            ' Only a real change raises PropertyChanged, so assigning the current text again
            ' notifies no one.
            If sMessage <> value Then
                sMessage = value
                OnPropertyChanged("Message")
            End If
        End Set
    End Property


#End Region

#Region "Event Handler"
    ''' <summary>
    ''' notify user interface that property value is changed
    ''' </summary>
    ''' <param name="PropertyName"></param>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        ' With no handlers attached, RaiseEvent does nothing. Overrides should call this base
        ' method, or listeners will not be notified.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region
End Class
