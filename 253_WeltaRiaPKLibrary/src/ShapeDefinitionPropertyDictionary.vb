''' <summary>
''' Dictionary of shape property values keyed by property type, with helpers that find the keys it
''' shares with another dictionary and render its entries as text.
''' </summary>
Public MustInherit Class AShapeDefinitionPropertyDictionary
    Inherits Dictionary(Of ShapeDefinitionPropertyTypes, Object)
    Implements IShapeDefinitionPropertyDictionary

    ''' <summary>
    ''' Returns the keys also found in CompareDictionary, in this dictionary's enumeration order; an
    ''' empty or disjoint pair gives an empty array.
    ''' </summary>
    Public Function GetIntersectedPropertyTypes(ByVal CompareDictionary As IShapeDefinitionPropertyDictionary) As ShapeDefinitionPropertyTypes() Implements IShapeDefinitionPropertyDictionary.GetIntersectedPropertyTypes
        Dim oIntersected As New List(Of ShapeDefinitionPropertyTypes)

        For Each oKey As ShapeDefinitionPropertyTypes In Me.Keys
            If CompareDictionary.ContainsKey(oKey) Then oIntersected.Add(oKey)
        Next

        Return oIntersected.ToArray

    End Function

    ''' <summary>
    ''' Formats each entry as "Key - Value"; a Nothing value throws when ToString is called on it.
    ''' </summary>
    Public Function GetPropertyDescriptions() As String() Implements IShapeDefinitionPropertyDictionary.GetPropertyDescriptions
        Dim oDescriptions As New List(Of String)

        For Each oKey As ShapeDefinitionPropertyTypes In Me.Keys
            oDescriptions.Add(oKey.ToString + " - " + Me(oKey).ToString)
        Next

        Return oDescriptions.ToArray

    End Function

End Class

Public Class ShapeDefinitionPropertyDictionary
    Inherits AShapeDefinitionPropertyDictionary

End Class
