' A custom property with an ID, a default value and a current value, which reports each setter
' call through INotifyPropertyChanged. LoadFromXML fills ID and DefaultValue from the inner text
' of same-named child elements and leaves Value as it was. The constructors chain, so ID and
' DefaultValue pass through their setters and raise PropertyChanged just as later changes do.
Imports System.ComponentModel
Imports System.Xml

Public Class EDXMLCustomProperty
    Inherits AEDXMLElement
    Implements INotifyPropertyChanged

#Region "Attributes"

    Private sID As String = ""
    Private sDefaultValue As String = ""
    Private sValue As String = ""

#End Region

#Region "Events"

    Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Properties"

    ''' <summary>
    ''' Enumerating the node walks its child nodes. Unknown names are skipped, a repeated name keeps
    ''' the last text, and the result is True whatever the base returned.
    ''' </summary>
    Public Overrides Function LoadFromXML(ByVal oXMLNode As System.Xml.XmlNode) As Boolean
        Dim bReturn As Boolean = MyBase.LoadFromXML(oXMLNode)
        For Each oXMLChild As XmlNode In oXMLNode
            Select Case oXMLChild.Name
                Case "ID" : Me.ID = oXMLChild.InnerText
                Case "DefaultValue" : Me.DefaultValue = oXMLChild.InnerText
            End Select
        Next
        bReturn = True
        Return bReturn
    End Function

    Public Property [ID]() As String
        Get
            Return Me.sID
        End Get
        Set(ByVal value As String)
            Me.sID = value
            OnPropertyChanged("ID")
        End Set
    End Property

    Public Property [DefaultValue]() As String
        Get
            Return Me.sDefaultValue
        End Get
        Set(ByVal value As String)
            Me.sDefaultValue = value
            OnPropertyChanged("DefaultValue")
        End Set
    End Property

    Public Property Value() As String
        Get
            Return Me.sValue
        End Get
        Set(ByVal value As String)
            Me.sValue = value
            OnPropertyChanged("Value")
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        'Nothing yet to do
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first, then sets ID through the setter. The event
    ''' therefore fires during construction, before any handler can be attached.
    ''' </summary>
    Public Sub New(ByVal NewID As String)
        Me.New()
        Me.ID = NewID
    End Sub

    Public Sub New(ByVal NewID As String, ByVal NewDefaultValue As String)
        MyClass.New(NewID)
        Me.DefaultValue = NewDefaultValue
    End Sub

#End Region

#Region "Methods"

    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))

    End Sub

#End Region

End Class
