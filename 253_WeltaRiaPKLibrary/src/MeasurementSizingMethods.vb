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
    ' Members the PK libraries name (appended).
    Forced = 8
    FrameMinusOpening = 9
    PercentFixed = 10
End Enum
