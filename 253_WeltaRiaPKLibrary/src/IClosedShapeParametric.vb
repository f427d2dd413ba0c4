' Declares a pairing of outside and inside general shape parametrics.
#Region "Imports Statements"

Imports WeltaRia.Common

#End Region


Public Interface IClosedShapeParametric
    Property OutsideComponent() As GeneralShapeParametric
    Property InsideComponent() As GeneralShapeParametric
End Interface
