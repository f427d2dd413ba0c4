''' <summary>
''' RuleVariableTypes enumeration
''' </summary>
''' <remarks></remarks>
Public Enum RuleVariableTypes
    ''' <summary>
    ''' Dimension is 0, so an unset variable type reads as Dimension.
    ''' </summary>
    Dimension
    Question
End Enum
