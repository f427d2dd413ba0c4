Public Interface IOverallTemplateMeasurement
    Inherits ITemplateMeasurement

#Region "Variables"
    ''' <summary>
    ''' ReadOnly only blocks replacing the list. Callers can still add or remove components through
    ''' it.
    ''' </summary>
    ReadOnly Property Components() As List(Of IComponent)

    ''' <summary>
    ''' The overall measurement type created for the component
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property OverallMeasurementType() As OverallTemplateMeasurementTypes
#End Region

End Interface
