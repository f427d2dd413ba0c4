''' <summary>
''' Concrete mull segment adding nothing to the inherited segment behavior.
''' </summary>
Public Class GenericMullSegmentADP
    Inherits AMullSegmentADP

End Class
