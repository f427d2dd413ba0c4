''' <summary>
''' A read-only boolean outcome tagged with the kind of logic rule producing it.
''' </summary>
Public Interface ILogicRule
    ReadOnly Property Value() As Boolean
    ReadOnly Property Type() As LogicRuleTypes
End Interface
