''' <summary>
''' StatusErrorLevels enumeration
''' </summary>
''' <remarks></remarks>
Public Enum StatusErrorLevels
    ''' <summary>
    ''' OK is 0, HardError 1 and Warning 2, so the numeric order does not follow severity.
    ''' </summary>
    OK
    HardError
    Warning
    ' Members the PK libraries name (appended).
    Alert = 6
    Information = 7
End Enum
