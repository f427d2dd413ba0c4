''' <summary>
''' Concrete calculator that takes all of its behaviour from ADimensioningTemplateCalculator.
''' </summary>
Public Class DimensioningTemplateCalculator
    Inherits ADimensioningTemplateCalculator
End Class
