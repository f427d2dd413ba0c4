' Pairs a component with the option for aligning its start and end points.
Imports System.ComponentModel

Public Interface IDimensioningTemplateComponent
    Property Component() As IComponent
    Property AlignmentOption() As ComponentAlignmentOptions

End Interface
