''' <summary>
''' MeasurementSizingMethods enumeration
''' </summary>
''' <remarks>Sizing method for the component</remarks>
Public Enum MeasurementSizingMethods
    ''' <summary>
    ''' NotSpecified is 0, so an unset sizing method is NotSpecified rather than Standard.
    ''' </summary>
    NotSpecified
    Standard
    Fixed
    Proportional
End Enum
