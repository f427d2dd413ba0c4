Imports WeltaRia.CommonLibrary

''' <summary>
''' IShapeDefinitionFactory interface
''' </summary>
''' <remarks></remarks>
Public Interface IShapeDefinitionFactory

#Region "Functions"
    ''' <summary>Generates the ShapeDefinitions for the standard shapes</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GenerateStandardShapeDefinitions() As IShapeDefinitionDictionary
    ''' <summary>
    ''' The Generate functions return a definition. The Load functions fill a definition the caller
    ''' supplies and report success as a Boolean.
    ''' </summary>
    Function GenerateDefinitionFromADP(ByVal SourceADP As AAdvacnedDrawingParametric) As IShapeDefinition
    Function GenerateDefinitionFromTCD(ByVal SourceTCD As IDimensioningTemplate) As IShapeDefinition

    ''' <summary>Loads the standard ShapeDefinitions into the supplied ShapeDefinitionDictionary.  Returns true if successful.</summary>
    ''' <param name="TargetDefinitionDictionary"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function LoadStandardShapeDefinitions(ByVal TargetDefinitionDictionary As IShapeDefinitionDictionary) As Boolean
    ''' <summary>
    ''' TargetDefinition must already exist, because this fills it rather than creating one.
    ''' </summary>
    Function LoadDefinitionFromADP(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal TargetDefinition As IShapeDefinition) As Boolean
    Function LoadDefinitionFromTCD(ByVal SourceTCD As IDimensioningTemplate, ByVal TargetDefinition As IShapeDefinition) As Boolean
#End Region

End Interface
