''' <summary>
''' A rule that evaluates a logic condition and then runs either the then or else mutator.
''' </summary>
Public Interface IIfThenElseRule
    Property ConditionRule() As ILogicRule
    Property ThenRule() As IMutatorRule
    Property ElseRule() As IMutatorRule
    Function RunRule() As Object
End Interface
