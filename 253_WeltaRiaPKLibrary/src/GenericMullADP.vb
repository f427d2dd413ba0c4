''' <summary>
''' Standalone mull: after the base recalculation it raises the recalculated notice and, when
''' syncing is enabled, requests a window sync; recalculation is allowed only when both the base
''' check and the shape check pass.
''' </summary>
Public Class GenericMullADP
    Inherits AMullADP

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate() Then Return False
        If IsShapeValidToRecalculate() Then Return True
        Return False
    End Function
End Class
