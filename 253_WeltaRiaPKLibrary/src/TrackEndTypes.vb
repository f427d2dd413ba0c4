''' <summary>
''' TrackEndTypes enumeration
''' </summary>
''' <remarks></remarks>
Public Enum TrackEndTypes
    ''' <summary>
    ''' NotSpecified is 0, so an unset end is neither TrackEnd nor Pocket.
    ''' </summary>
    NotSpecified
    TrackEnd
    Pocket
End Enum
