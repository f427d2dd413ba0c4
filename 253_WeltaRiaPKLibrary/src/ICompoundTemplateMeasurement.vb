''' <summary>
''' A template measurement made up of a list of other template measurements.
''' </summary>
Public Interface ICompoundTemplateMeasurement
    Inherits ITemplateMeasurement
    ReadOnly Property Measurements() As List(Of ITemplateMeasurement)
End Interface
