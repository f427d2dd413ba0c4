' Decides whether two shape definitions match and finds matching shapes in a definition
' dictionary. Two definitions match when, for each key that GetIntersectedPropertyTypes returns
' for the pair, both sides hold equal properties. ShapeDefinitionComparer adds nothing to the base
' behavior.
#Region " Shape Definition Comparer "

Public MustInherit Class AShapeDefinitionComparer

    Implements IShapeDefinitionComparer

#Region " Constructor "

    Protected Sub New()

    End Sub

#End Region

#Region " IShapeDefinitionComparer Implementation "

    Public Function AreDefinitionsEqual(PrimaryDefinition As IShapeDefinition, SecondaryDefinition As IShapeDefinition) As Boolean Implements IShapeDefinitionComparer.AreDefinitionsEqual
        For Each Key In PrimaryDefinition.Properties.GetIntersectedPropertyTypes(SecondaryDefinition.Properties)
            ' Stops at the first key whose items differ by Equals; if the key set is empty, the
            ' definitions count as equal.
            If Not PrimaryDefinition.Properties.Item(Key).Equals(SecondaryDefinition.Properties.Item(Key)) Then Return False
        Next
        Return True
    End Function

    Public Function GetMatchingShapes(SourceDefinition As IShapeDefinition, AvailableShapeDefinitions As IShapeDefinitionDictionary) As ExtendedShapes() Implements IShapeDefinitionComparer.GetMatchingShapes
        Dim MatchedShapes As New List(Of ExtendedShapes)
        For Each P In AvailableShapeDefinitions.Keys
            If AreDefinitionsEqual(SourceDefinition, AvailableShapeDefinitions.Item(P)) Then MatchedShapes.Add(P)
        Next
        Return MatchedShapes.ToArray
    End Function

    Public Function GetMatchingShape(SourceDefinition As IShapeDefinition, AvailableShapeDefinitions As IShapeDefinitionDictionary, LikelyShape As ExtendedShapes) As ExtendedShapes Implements IShapeDefinitionComparer.GetMatchingShape
        Dim Definition As IShapeDefinition = Nothing
        ' The likely shape is checked first and returned without a scan when it matches;
        ' NotSpecified, or a shape absent from the dictionary, skips this step.
        If LikelyShape <> ExtendedShapes.NotSpecified AndAlso AvailableShapeDefinitions.TryGetValue(LikelyShape, Definition) Then
            If AreDefinitionsEqual(SourceDefinition, Definition) Then Return LikelyShape
        End If
        For Each P In AvailableShapeDefinitions
            ' Returns the first match in the dictionary's enumeration order, or NotSpecified when
            ' none matches.
            If AreDefinitionsEqual(SourceDefinition, P.Value) Then Return P.Key
        Next
        Return ExtendedShapes.NotSpecified
    End Function

#End Region

End Class

Public Class ShapeDefinitionComparer
    Inherits AShapeDefinitionComparer

    Public Sub New()

    End Sub

End Class

#End Region
