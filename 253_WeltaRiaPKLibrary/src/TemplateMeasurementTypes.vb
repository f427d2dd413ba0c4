''' <summary>
''' TemplateMeasurementTypes enumeration
''' </summary>
''' <remarks></remarks>
Public Enum TemplateMeasurementTypes
    ''' <summary>
    ''' NotSpecified is 0, so an unset measurement type is NotSpecified.
    ''' </summary>
    NotSpecified
    ComponentMeasurement
    ComponentPairAngle
    OverallSize
    Compound
End Enum
