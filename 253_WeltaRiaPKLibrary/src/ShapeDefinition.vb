''' <summary>
''' Holds a shape's property dictionary, created with each instance and exposed read-only;
''' ShapeDefinition is a concrete subclass adding nothing.
''' </summary>
Public MustInherit Class AShapeDefinition
    Implements IShapeDefinition

    Private oProperties As New ShapeDefinitionPropertyDictionary

    Public ReadOnly Property Properties As IShapeDefinitionPropertyDictionary Implements IShapeDefinition.Properties
        Get
            Return oProperties
        End Get
    End Property

End Class

Public Class ShapeDefinition
    Inherits AShapeDefinition

End Class
