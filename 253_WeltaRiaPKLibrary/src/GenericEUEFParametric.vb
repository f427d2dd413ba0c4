Option Explicit On
Option Strict On

Imports WeltaRia.PKLibrary.ADPManager

Public Class GenericEUEFParametric
    Inherits AEUEFParametric

    ''' <summary>
    ''' Creates a new generic EUEF Parametric type.
    ''' </summary>
    Sub New()

    End Sub


#Region " Interface Overrides "

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Autalized Class Interface Value
        '   In this case, when there's a change in the EUEF or one of it's tip to tip layers, call the Recalculated event.
        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Most, if not all, SyncingEnabled ADPs should include this at the end.
        '   during the recalculation method.  Even if just checking to make sure
        '   handlers are not added, that should be sufficient for it to stop.
        '
        '   If a custom recalculate routine is not specified.
        If Me.SyncingEnabled Then
            Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

    End Sub

#End Region

End Class
