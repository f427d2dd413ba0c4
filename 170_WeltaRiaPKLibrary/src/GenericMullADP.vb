Option Explicit On
Option Strict On

''' <summary>
''' Represents a mull as a mull
''' </summary>
''' <remarks></remarks>
Public Class GenericMullADP
    Inherits AMullADP


#Region " Base Class Method Overrides "
    ''' <summary>
    ''' Recalculates the mull ADP
    ''' </summary>
    ''' <param name="RecalculationSource">AAdvacnedDrawingParametric</param>
    ''' <param name="LastRecalculationSource">AAdvacnedDrawingParametric</param>
    ''' <param name="RecalculationDirection">EventArguments</param>
    ''' <remarks></remarks>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'call the base
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Raise Recalculate
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' The sync request comes after OnRecalculated and is skipped while syncing is
        ' disabled.
        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

    ''' <summary>
    ''' Valid only when both the base check and the shape check pass.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate Then Return False
        If IsShapeValidToRecalculate Then Return True
        Return False
    End Function
#End Region

End Class
