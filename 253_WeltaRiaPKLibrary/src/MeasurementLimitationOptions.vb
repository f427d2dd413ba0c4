''' <summary>
''' MeasurementLimitationOptions enumeration
''' </summary>
''' <remarks></remarks>
Public Enum MeasurementLimitationOptions
    Equals
    ''' <summary>
    ''' Equals is 0, so an unset option compares as Equals.
    ''' </summary>
    LessThan
    LessThanOrEqual
    GreaterThan
    GreaterThanOrEqual
End Enum
