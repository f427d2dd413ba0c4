''' <summary>
''' Function definition that only tags itself as ReflectedFunction when constructed.
''' </summary>
Public Class ReflectedFunctionDefinition
    Inherits AFunctionDefinition

    Public Sub New()
        MyBase.New()
        SetType(FunctionDefinitionTypes.ReflectedFunction)

    End Sub


End Class
