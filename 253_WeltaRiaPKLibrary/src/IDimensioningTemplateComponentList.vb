' A list of template components that works as an enumerable, a collection and an indexed list, and
' converts to and from plain component lists.
Imports System.Drawing.Drawing2D


Public Interface IDimensioningTemplateComponentList
    Inherits IEnumerable(Of IDimensioningTemplateComponent), ICollection(Of IDimensioningTemplateComponent), IList(Of IDimensioningTemplateComponent)
    Function ToArray() As IDimensioningTemplateComponent()
    Function GenerateComponentList() As List(Of IComponent)
    Sub LoadToComponentList(ByVal SourceComponents As IList(Of IComponent))
    Sub LoadFromComponentList(ByVal SourceComponents As IList(Of IComponent))
    ''' <summary>
    ''' Lookups by the wrapped component or by its component location.
    ''' </summary>
    Function FindByComponent(ByVal TargetComponent As IComponent) As IDimensioningTemplateComponent
    Function FindByComponentLocation(ByVal TargetLocation As ComponentLocations) As IDimensioningTemplateComponent

End Interface
