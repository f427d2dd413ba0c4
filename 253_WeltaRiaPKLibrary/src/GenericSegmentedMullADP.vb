''' <summary>
''' Concrete segmented mull: runs the inherited segmenting recalculation, then raises the
''' recalculated notice and, when syncing is enabled, requests a window sync; these still fire when
''' the base returned early during its segment pass.
''' </summary>
Public Class GenericSegmentedMullADP
    Inherits ASegmentedMullADP

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub


End Class
