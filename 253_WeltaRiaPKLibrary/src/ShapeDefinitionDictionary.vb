''' <summary>
''' Maps each extended shape kind to its definition; the concrete subclass adds nothing.
''' </summary>
Public MustInherit Class AShapeDefinitionDictionary
    Inherits Dictionary(Of ExtendedShapes, IShapeDefinition)
    Implements IShapeDefinitionDictionary

End Class

Public Class ShapeDefinitionDictionary
    Inherits AShapeDefinitionDictionary

End Class
