' The rule framework's operators of ADPEnums.vb (moved here: 253, the newer version, holds the rest of that file).
Public Enum CompairOperators
    DoesEqual = 0
    DoesNotEqual = 1
    LessThan = 2
    LessThanOrEquals = 3
    GreaterThan = 4
    GreaterThanOrEqual = 5
End Enum
Public Enum ConjunctionOperators
    AndOperator = 0
    OrOperator = 1
End Enum
