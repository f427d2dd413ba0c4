Imports WeltaRia.CommonLibrary

''' <summary>
''' IShapeDefinition interface
''' </summary>
''' <remarks></remarks>
Public Interface IShapeDefinition

#Region "Variables"
    ''' <summary>
    ''' Read-only reference. Entries are still changed through the dictionary itself.
    ''' </summary>
    ReadOnly Property Properties() As IShapeDefinitionPropertyDictionary
#End Region

End Interface
