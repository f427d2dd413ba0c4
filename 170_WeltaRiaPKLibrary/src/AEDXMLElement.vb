' Abstract base for EDXML elements that keeps a list of EDXMLCustomProperty and a
' loaded-from-EDXML flag. Each time either property is set it raises EDXMLCustomPropertyChanged.
' Derived classes override LoadFromXML; this version reads nothing and returns False.
Imports System.Xml

Public MustInherit Class AEDXMLElement
    Implements IEDXMLElement

#Region "Attributes"

    Event EDXMLCustomPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IEDXMLElement.EDXMLCustomPropertyChanged

    Private oEDXMLCustomProperties As New List(Of EDXMLCustomProperty)
    Private bLoadedFromEDXML As Boolean = False

#End Region

#Region "Properties"

    Public Property EDXMLCustomProperties() As List(Of EDXMLCustomProperty) Implements IEDXMLElement.EDXMLCustomProperties
        Get
            Return Me.oEDXMLCustomProperties
        End Get
        Set(ByVal value As List(Of EDXMLCustomProperty))
            ' Only replacing the whole list raises the event; adding to or removing from the
            ' returned list raises nothing.
            Me.oEDXMLCustomProperties = value
            OnCustomPropertyChanged("EDXMLCustomProperties")
        End Set
    End Property

    Public Property LoadedFromEDXML() As Boolean Implements IEDXMLElement.LoadedFromEDXML
        Get
            Return Me.bLoadedFromEDXML
        End Get
        Set(ByVal value As Boolean)
            Me.bLoadedFromEDXML = value
            OnCustomPropertyChanged("LoadedFromEDXML")
        End Set
    End Property

#End Region

#Region "Methods"

    Public Overridable Function LoadFromXML(ByVal oXMLNode As XmlNode) As Boolean Implements IEDXMLElement.LoadFromXML
        Dim bReturn As Boolean = False

        Return bReturn
    End Function

    Protected Sub OnCustomPropertyChanged(ByVal PropertyName As String)

        ' Handlers receive plain EventArgs, so they learn that something changed but not which
        ' property.
        RaiseEvent EDXMLCustomPropertyChanged(Me, New System.EventArgs)

    End Sub

#End Region

End Class
