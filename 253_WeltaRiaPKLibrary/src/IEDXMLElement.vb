''' <summary>
''' The Obsolete attribute has its error flag set to True, so any reference to this interface fails
''' to compile. Implementers and callers must stop using it before the project will build.
''' </summary>
<Obsolete("Deprecated", True)>
Public Interface IEDXMLElement
#Region "Events"
    ''' <summary>
    '''   Occurs when any of the Window or Window sets custom properties are changed.
    ''' </summary>
    ''' <remarks></remarks>
    Event EDXMLCustomPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "Functions"
    ''' <summary>
    '''   Loads the object's basic properties from the XMLNode.
    ''' </summary>
    ''' <param name="oXMLNode">Node to import data from</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function LoadFromXML(ByVal oXMLNode As System.Xml.XmlNode) As Boolean
#End Region

#Region "Variables"
    ''' <summary>
    ''' Gets/sets the EDXML custom property collection.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property EDXMLCustomProperties As List(Of EDXMLCustomProperty)

    ''' <summary>
    ''' Gets/sets whether the element has been intialized from EDXML.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property LoadedFromEDXML As Boolean
#End Region
End Interface
