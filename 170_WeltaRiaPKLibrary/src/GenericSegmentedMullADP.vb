Option Explicit On
Option Strict On

''' <summary>
''' Represents a segmented mull
''' </summary>
''' <remarks></remarks>
Public Class GenericSegmentedMullADP
    Inherits ASegmentedMullADP

#Region " Base Class Method Overrides "

    ''' <summary>
    ''' Overrides the ADP Manager generic handler for EUEF managers.
    ''' </summary>
    ''' <param name="RecalculationSource">The source of the recalculation</param>
    ''' <param name="LastRecalculationSource">The last source of the recalculation</param>
    ''' <param name="RecalculationDirection">The direction of the recalcualtion</param>
    ''' <remarks></remarks>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'call the base
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        'Raise Recalculate
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' Runs after the base has refitted the mull and its segments, so the event and the
        ' sync see the final shape.
        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub


#End Region

End Class
