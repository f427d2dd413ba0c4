' Declares comparisons between shape definitions, and lookups that map a definition to
' ExtendedShapes values drawn from a dictionary of available definitions.
Imports WeltaRia.CommonLibrary

''' <summary>
''' IShapeDefinitionComparer interface
''' </summary>
''' <remarks></remarks>
Public Interface IShapeDefinitionComparer

#Region "Functions"
    Function AreDefinitionsEqual(ByVal PrimaryDefinition As IShapeDefinition, ByVal SecondaryDefinition As IShapeDefinition) As Boolean
    ''' <summary>
    ''' Returns the candidates as an array, so it can report no match or several matches.
    ''' </summary>
    Function GetMatchingShapes(ByVal SourceDefinition As IShapeDefinition, ByVal AvailableShapeDefinitions As IShapeDefinitionDictionary) As ExtendedShapes()
    ''' <summary>
    ''' Single-result form of the lookup that also takes a LikelyShape argument.
    ''' </summary>
    Function GetMatchingShape(ByVal SourceDefinition As IShapeDefinition, ByVal AvailableShapeDefinitions As IShapeDefinitionDictionary, ByVal LikelyShape As ExtendedShapes) As ExtendedShapes
#End Region

End Interface
