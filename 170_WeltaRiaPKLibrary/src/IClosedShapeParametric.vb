' Declares a closed shape as an outside plus an inside shape, and an ELM type query.
Imports WeltaRia
Public Interface IClosedShapeParametric
    Property OutsideComponent() As GeneralShapeParametric
    Property InsideComponent() As GeneralShapeParametric

End Interface

Public Interface IELMParametric
    ReadOnly Property ELMType() As ELMParametricTypes
End Interface
