''' <summary>
''' A read-only untyped value tagged with the kind of value rule producing it.
''' </summary>
Public Interface IValueRule
    ReadOnly Property Value() As Object
    ReadOnly Property Type() As ValueRuleTypes
End Interface
