''' <summary>
''' A template measurement that measures a list of components using one component measurement type.
''' </summary>
Public Interface IComponentMeasurementTemplateMeasurement
    Inherits ITemplateMeasurement
    ReadOnly Property Components() As List(Of ComponentMeasurementComponent)
    Property ComponentMeasurementType() As ComponentMeasurementTypes

End Interface
