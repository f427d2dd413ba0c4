''' <summary>
''' Changes one measurement type on a given ADP to a new value, collecting recalculation errors.
''' </summary>
Public Interface IDimensioningTemplateCalculator
    Function ChangeMeasurement(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal ChangedMeasurementType As MeasurementTypes, ByVal NewValue As Double, ByVal RecalculationErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
End Interface
