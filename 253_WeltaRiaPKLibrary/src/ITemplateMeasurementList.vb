''' <summary>
''' The list of a dimensioning template's measurements (ATemplateMeasurementList, ITemplateMeasurement.LinkedMeasurements):
''' ITemplateMeasurementListBase over ITemplateMeasurement.
''' </summary>
Public Interface ITemplateMeasurementList
    Inherits ITemplateMeasurementListBase(Of ITemplateMeasurement)
End Interface

''' <summary>
''' The list of a dimensioning template's constraints (ATemplateConstraintList): ITemplateConstraintListBase over
''' ITemplateConstraint.
''' </summary>
Public Interface ITemplateConstraintList
    Inherits ITemplateConstraintListBase(Of ITemplateConstraint)
End Interface

''' <summary>
''' The shape definitions by shape (AShapeDefinitionDictionary, IShapeDefinitionFactory).
''' </summary>
Public Interface IShapeDefinitionDictionary
    Inherits IDictionary(Of ExtendedShapes, IShapeDefinition)
End Interface

''' <summary>
''' What collects a shape's limitation messages (AAdvacnedDrawingParametric).
''' </summary>
Public Interface IMessageLogger
    Function GetAllLimitations() As LimitationList
    Sub AddLimitation(limitationMessage As String, limitationLevel As LimitationLevels, source As Object, limitationType As LimitationTypes)
End Interface
