' Declares a dictionary that maps ShapeDefinitionPropertyTypes keys to untyped Object values.
Imports WeltaRia.CommonLibrary

''' <summary>
''' IShapeDefinitionPropertyDictionary interface
''' </summary>
''' <remarks></remarks>
Public Interface IShapeDefinitionPropertyDictionary
    Inherits IDictionary(Of ShapeDefinitionPropertyTypes, Object)

#Region "Functions"
    ''' <summary>
    ''' Returns the property types that are keys in both this dictionary and the compared one.
    ''' </summary>
    Function GetIntersectedPropertyTypes(ByVal CompareDictionary As IShapeDefinitionPropertyDictionary) As ShapeDefinitionPropertyTypes()
    ''' <summary>
    ''' Returns descriptions of the properties as a String array.
    ''' </summary>
    Function GetPropertyDescriptions() As String()
#End Region

End Interface
