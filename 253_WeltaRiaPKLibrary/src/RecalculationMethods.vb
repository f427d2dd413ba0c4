''' <summary>
''' RecalculationMethods enumeration
''' </summary>
''' <remarks></remarks>
Public Enum RecalculationMethods
    ''' <summary>
    ''' NotSpecified is 0, so an unset method is NotSpecified rather than Standard.
    ''' </summary>
    NotSpecified
    Standard
    FromParent
    FromChild
End Enum
