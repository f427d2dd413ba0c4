''' <summary>
''' Pairs a parametric drawing object with an integer drawing section, so the two travel together as
''' one value.
''' </summary>
Public Structure ADPDrawingContainer
    Public DrawSection As Integer
    Public Parametric As AAdvacnedDrawingParametric
    Public Sub New(ByVal NewParametric As AAdvacnedDrawingParametric, ByVal NewDrawSection As Integer)
        DrawSection = NewDrawSection
        Parametric = NewParametric
    End Sub
End Structure
