Imports System.ComponentModel

''' <summary>
''' IDimensioningTemplateRecalculateError interface
''' </summary>
''' <remarks></remarks>
Public Interface IDimensioningTemplateRecalculateError
    Inherits INotifyPropertyChanged

    ''' <summary>
    ''' Because the interface inherits INotifyPropertyChanged, bound views expect PropertyChanged
    ''' when Message changes.
    ''' </summary>
    Property Message() As String
End Interface
