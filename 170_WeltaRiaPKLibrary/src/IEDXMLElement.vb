' Element loaded from an XML node that keeps custom properties, raises an event when one changes,
' and records whether it was loaded from EDXML.
Imports System.Xml
Public Interface IEDXMLElement
    Property EDXMLCustomProperties() As List(Of EDXMLCustomProperty)
    Function LoadFromXML(ByVal oXMLNode As XmlNode) As Boolean
    Event EDXMLCustomPropertyChanged(ByVal sender As Object, ByVal e As EventArgs)
    Property LoadedFromEDXML() As Boolean
End Interface
