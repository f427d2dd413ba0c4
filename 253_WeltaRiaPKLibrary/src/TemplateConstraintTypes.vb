''' <summary>
''' TemplateConstraintTypes enumeration
''' </summary>
''' <remarks></remarks>
Public Enum TemplateConstraintTypes
    ''' <summary>
    ''' NotSpecified is 0, so an unset constraint type is NotSpecified.
    ''' </summary>
    NotSpecified
    RadiusType
    MeasurementLimitation
End Enum
