''' <summary>
''' RuleSections enumeration
''' </summary>
''' <remarks></remarks>
Public Enum RuleSections
    ''' <summary>
    ''' Condition is 0, so an unset section reads as Condition.
    ''' </summary>
    Condition
    Value
End Enum
