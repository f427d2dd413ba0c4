''' <summary>
''' Read-only here, so each implementation fixes its own ELM type and callers cannot set it.
''' </summary>
Public Interface IELMParametric
    ''' <summary>
    ''' The type of ELM object to be created
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ELMType() As ELMParametricTypes
End Interface
