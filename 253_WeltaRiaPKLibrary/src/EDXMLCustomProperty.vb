' Keeps an ID, a default value and a current value as strings, and raises PropertyChanged with the
' property's name on every set, even when the value is the same. The Obsolete attribute is marked
' as an error, so any code that uses the class fails to compile. LoadFromXML lets the base class
' read the node first, then takes ID and DefaultValue from the inner text of matching child
' elements.
Imports System.Data.OleDb
Imports System.ComponentModel

<Obsolete("Deprecated", True)>
Public Class EDXMLCustomProperty

    Inherits AEDXMLElement
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private sID As String = ""
    Private sDefaultValue As String = ""
    Private sValue As String = ""

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal NewID As String)
        Me.New()

        Me.ID = NewID

    End Sub

    ''' <summary>
    ''' Chains through the other constructors, so ID is set before DefaultValue, and each raises
    ''' PropertyChanged through its setter.
    ''' </summary>
    Public Sub New(ByVal NewID As String, ByVal NewDefaultValue As String)
        Me.New(NewID)

        Me.DefaultValue = NewDefaultValue

    End Sub

    Public Overrides Function LoadFromXML(ByVal oXMLNode As System.Xml.XmlNode) As Boolean

        Dim bResult As Boolean = MyBase.LoadFromXML(oXMLNode)
        For Each oChildNode As Xml.XmlNode In oXMLNode
            Select Case oChildNode.Name
                Case "ID" : Me.ID = oChildNode.InnerText
                Case "DefaultValue" : Me.DefaultValue = oChildNode.InnerText
            End Select
        Next
        bResult = True
        Return bResult

    End Function

    Public Property ID() As String
        Get
            Return Me.sID
        End Get
        Set(ByVal value As String)
            Me.sID = value
            OnPropertyChanged("ID")
        End Set
    End Property
    Public Property DefaultValue() As String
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

    Protected Overridable Sub OnPropertyChanged(PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

End Class
