''' <summary>
''' Sizing-method information that tracks whether the user chose the method and round-trips through
''' XML serialization.
''' </summary>
Public Interface IMeasurementInfo
    ReadOnly Property SizingMethod() As MeasurementSizingMethods
    Property SizingMethodSetByUser() As Boolean

    Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

    Function LoadSerialization(ByVal ADPNode As Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String

End Interface
