''' <summary>
''' Concrete generator that takes all of its behaviour from ADimensioningTemplateGenerator.
''' </summary>
Public Class DimensioningTemplateGenerator
    Inherits ADimensioningTemplateGenerator
End Class
