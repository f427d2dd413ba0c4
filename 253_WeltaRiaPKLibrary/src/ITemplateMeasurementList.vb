''' <summary>
''' The list of a dimensioning template's measurements (ATemplateMeasurementList, ITemplateMeasurement.LinkedMeasurements):
''' ITemplateMeasurementListBase over ITemplateMeasurement. Declared nowhere in the first commit; written from its callers.
''' </summary>
Public Interface ITemplateMeasurementList
    Inherits ITemplateMeasurementListBase(Of ITemplateMeasurement)
End Interface

''' <summary>
''' The list of a dimensioning template's constraints (ATemplateConstraintList): ITemplateConstraintListBase over
''' ITemplateConstraint. Declared nowhere in the first commit; written from its callers.
''' </summary>
Public Interface ITemplateConstraintList
    Inherits ITemplateConstraintListBase(Of ITemplateConstraint)
End Interface

''' <summary>
''' The shape definitions by shape (AShapeDefinitionDictionary, IShapeDefinitionFactory). Declared nowhere in the first
''' commit; written from its callers.
''' </summary>
Public Interface IShapeDefinitionDictionary
    Inherits IDictionary(Of ExtendedShapes, IShapeDefinition)
End Interface

''' <summary>
''' What collects a shape's limitation messages (AAdvacnedDrawingParametric). Declared nowhere in the first commit;
''' written from its implementer.
''' </summary>
Public Interface IMessageLogger
    Function GetAllLimitations() As LimitationList
    Sub AddLimitation(limitationMessage As String, limitationLevel As LimitationLevels, source As Object, limitationType As LimitationTypes)
End Interface
