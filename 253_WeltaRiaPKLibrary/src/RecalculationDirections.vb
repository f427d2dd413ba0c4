''' <summary>
''' RecalculationDirections enumeration
''' </summary>
''' <remarks></remarks>
Public Enum RecalculationDirections
    ''' <summary>
    ''' Unknown is 0, so an unset direction reads as Unknown.
    ''' </summary>
    Unknown
    FromCurrent
    FromParent
    FromChild
    FromSibling
    ' Members the PK libraries name (appended).
    Up = 7
End Enum
