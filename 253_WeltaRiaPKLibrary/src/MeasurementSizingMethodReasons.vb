''' <summary>
''' MeasurementSizingMethodReasons enumeration
''' </summary>
''' <remarks>Reason why sizing method has a certain value</remarks>
<Flags()> _
Public Enum MeasurementSizingMethodReasons
    ''' <summary>
    ''' Values are implicit: 0, 1 and 2, so Locked Or UserSpecified is 3. A new member needs an
    ''' explicit power of two, because its implicit value would be 3.
    ''' </summary>
    None
    Locked
    UserSpecified
    ' Members the PK libraries name (appended).
    UserProvidedSize = 2
End Enum
