''' <summary>
''' Obsolete with its error flag set to True turns any reference to this type into a compile error.
''' The class keeps a list of custom properties and a loaded flag, and each property setter raises
''' EDXMLCustomPropertyChanged through OnCustomPropertyChanged. LoadFromXML returns False without
''' reading the node unless a subclass overrides it.
''' </summary>
<Obsolete("Deprecated", True)>
Public MustInherit Class AEDXMLElement
    Implements IEDXMLElement

    Private oEDXMLCustomProperties As List(Of EDXMLCustomProperty) = New List(Of EDXMLCustomProperty)
    Private bLoadedFromEDXML As Boolean = False

    Protected Sub New()
    End Sub

    Public Event EDXMLCustomPropertyChanged As IEDXMLElement.EDXMLCustomPropertyChangedEventHandler Implements IEDXMLElement.EDXMLCustomPropertyChanged

    Public Property EDXMLCustomProperties() As List(Of EDXMLCustomProperty) Implements IEDXMLElement.EDXMLCustomProperties
        Get
            Return oEDXMLCustomProperties
        End Get
        Set(ByVal value As List(Of EDXMLCustomProperty))
            oEDXMLCustomProperties = value
            OnCustomPropertyChanged("EDXMLCustomProperties")
        End Set
    End Property

    Public Property LoadedFromEDXML() As Boolean Implements IEDXMLElement.LoadedFromEDXML
        Get
            Return bLoadedFromEDXML
        End Get
        Set(ByVal value As Boolean)
            bLoadedFromEDXML = value
            OnCustomPropertyChanged("LoadedFromEDXML")
        End Set
    End Property

    Public Overridable Function LoadFromXML(ByVal oXMLNode As System.Xml.XmlNode) As Boolean Implements IEDXMLElement.LoadFromXML
        Dim bRet As Boolean = False
        Return bRet
    End Function

    ''' <summary>
    ''' The property name is not passed on; handlers receive a plain EventArgs, so they cannot tell
    ''' which property changed.
    ''' </summary>
    Protected Sub OnCustomPropertyChanged(ByVal PropertyName As String)
        RaiseEvent EDXMLCustomPropertyChanged(Me, New EventArgs())
    End Sub

End Class
