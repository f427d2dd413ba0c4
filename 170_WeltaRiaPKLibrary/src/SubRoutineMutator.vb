''' <summary>
''' A mutator rule whose RunRule result is the Value of an assigned function definition, read again
''' on every run. Assigning the function raises a change notification through the base class.
''' </summary>
Public Class SubRoutineMutator
    Inherits AMutatorRule

    Private oAssignedFunction As IFunctionDefinition = Nothing

    Public Sub New()
        MyBase.New()
        SetType(MutatorRuleTypes.SubRoutineMutator)
    End Sub
    Public Sub New(ByVal NewAssignedFunction As IFunctionDefinition)
        Me.New()
        Me.AssignedFunction = NewAssignedFunction
    End Sub

    ''' <summary>
    ''' AssignedFunction must be set before this runs, or the member access on Nothing throws.
    ''' </summary>
    Public Overrides Function RunRule() As Object
        Return Me.AssignedFunction.Value

    End Function

    Public Property AssignedFunction() As IFunctionDefinition
        Get
            Return oAssignedFunction
        End Get
        Set(ByVal value As IFunctionDefinition)
            oAssignedFunction = value
            Me.OnPropertyChanged("AssignedFunction")
        End Set
    End Property
End Class
