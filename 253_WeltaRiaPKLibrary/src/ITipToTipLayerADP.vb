' Declares an ADP that stands for a named tip-to-tip layer.
Imports WeltaRia.CommonLibrary

Public Interface ITipToTipLayerADP
    Inherits IAdvancedDrawingParametric

    Property LayerName() As String
    Property TipToTipType() As TipToTipTypes
    ''' <summary>
    ''' A separate ADP that this layer refers to.
    ''' </summary>
    Property DetailedADP() As AAdvacnedDrawingParametric

End Interface
