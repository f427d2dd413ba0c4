''' <summary>
''' A typed rule whose RunRule call performs the change and returns an untyped result.
''' </summary>
Public Interface IMutatorRule
    ReadOnly Property Type() As MutatorRuleTypes
    Function RunRule() As Object
End Interface
