Imports System.Xml

''' <summary>
''' IMeasurementInfo interface
''' </summary>
''' <remarks></remarks>
Public Interface IMeasurementInfo

#Region "Variables"
    ''' <summary>
    ''' Sizing method for the component
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property SizingMethod() As MeasurementSizingMethods

    ''' <summary>
    ''' Reason why MeasurementComponent has a certain Sizing Method.  Allows each MeasurementComponent to have one or more reasons listed as to why it has that particular sizing method.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property SizingMethodReason() As MeasurementSizingMethodReasons
#End Region

#Region "Functions"
    ''' <summary>
    ''' Returns the serialized string from the MeasurementInfo
    ''' </summary>
    ''' <param name="ForStandard"></param>
    ''' <param name="ForHashCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
    ''' <summary>
    ''' Takes an XmlNode rather than text, so it is not a direct inverse of GetSerialization, which
    ''' returns a String. It also returns a String rather than a Boolean success flag.
    ''' </summary>
    Function LoadSerialization(ByVal ADPNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String
#End Region
    ' Members its implementers implement.
    Property SizingMethodSetByUser() As Boolean
End Interface
