''' <summary>
''' Describes a named, numbered function definition that exposes a typed, read-only value.
''' </summary>
Public Interface IFunctionDefinition
    ReadOnly Property Value() As Object
    ReadOnly Property Type() As FunctionDefinitionTypes
    Property ID() As Integer
    Property Name() As String
End Interface
