''' <summary>
''' A dimensioning template's components (ADimensioningTemplate.TemplateComponents): each shape component with how the
''' template aligns to it.
''' </summary>
Public Class DimensioningTemplateComponentList
    Inherits List(Of IDimensioningTemplateComponent)
    Implements IDimensioningTemplateComponentList

    Public Overloads Function ToArray() As IDimensioningTemplateComponent() Implements IDimensioningTemplateComponentList.ToArray
        Return MyBase.ToArray()
    End Function

    ''' <summary>The shape components, in list order.</summary>
    Public Function GenerateComponentList() As List(Of IComponent) Implements IDimensioningTemplateComponentList.GenerateComponentList
        Return Me.Select(Function(item) item.Component).ToList()
    End Function

    ''' <summary>Adds the shape components to SourceComponents.</summary>
    Public Sub LoadToComponentList(SourceComponents As IList(Of IComponent)) Implements IDimensioningTemplateComponentList.LoadToComponentList
        For Each templateComponent In Me
            SourceComponents.Add(templateComponent.Component)
        Next
    End Sub

    ''' <summary>Replaces the list with SourceComponents, each with the default alignment.</summary>
    Public Sub LoadFromComponentList(SourceComponents As IList(Of IComponent)) Implements IDimensioningTemplateComponentList.LoadFromComponentList
        Clear()
        For Each component In SourceComponents
            Add(New DimensioningTemplateComponent(component, Nothing))
        Next
    End Sub

    Public Function FindByComponent(TargetComponent As IComponent) As IDimensioningTemplateComponent Implements IDimensioningTemplateComponentList.FindByComponent
        Return Find(Function(item) item.Component Is TargetComponent)
    End Function

    Public Function FindByComponentLocation(TargetLocation As ComponentLocations) As IDimensioningTemplateComponent Implements IDimensioningTemplateComponentList.FindByComponentLocation
        Return Find(Function(item) item.Component IsNot Nothing AndAlso item.Component.ComponentLocation = TargetLocation)
    End Function
End Class
