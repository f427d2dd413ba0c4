''' <summary>
''' The calculation settings of an advanced drawing parametric (ACalculationSpecification). Declared nowhere in the first
''' commit; written from its implementer.
''' </summary>
Public Interface ICalculationSpecification
    Function Clone() As ACalculationSpecification
    Sub CopyFromExisting(SourceObject As ACalculationSpecification)
    ReadOnly Property AssignedADP() As AAdvacnedDrawingParametric
    Property ParallelingRadiusDrawingType() As ACalculationSpecification.ParallelingRadiusDrawingTypes
    ' Members its implementers implement.

End Interface
