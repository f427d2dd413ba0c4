' Declares a generic list of template measurements that can be searched by name or by
' MeasurementTypes value.
Imports WeltaRia.CommonLibrary

''' <summary>
''' ITemplateMeasurementListBase interface
''' </summary>
''' <remarks></remarks>
Public Interface ITemplateMeasurementListBase(Of T As ITemplateMeasurement)
    Inherits IList(Of T)
    Inherits IEnumerable(Of T)
    Inherits ICollection(Of T)

#Region "Functions"
    ''' <summary>
    ''' Returns a single T, so each search can report only one match.
    ''' </summary>
    Function FindByName(ByVal SourceName As String) As T
    ''' <summary>
    ''' Returns a single T in the same way as FindByName.
    ''' </summary>
    Function FindByMeasurementType(ByVal SourceMeasurementType As MeasurementTypes) As T
    Function ToArray() As T()
#End Region

End Interface
