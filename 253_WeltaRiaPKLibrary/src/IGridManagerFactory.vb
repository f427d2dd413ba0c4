' Declares a factory that prepares an ADP grid manager from a bounding ADP, a list of ADPs and a
' locked flag for each ADP.
Imports WeltaRia.CommonLibrary

Public Interface IGridManagerFactory

    Property BoundingADP() As AAdvacnedDrawingParametric
    ReadOnly Property ADPs() As List(Of AAdvacnedDrawingParametric)
    Property ResetParentADP() As Boolean
    ReadOnly Property ADPLockedStates() As System.Collections.Generic.IDictionary(Of AAdvacnedDrawingParametric, Boolean)

    ''' <summary>
    ''' Works on the passed-in grid manager and reports the outcome as a Boolean.
    ''' </summary>
    Function SetupGridManager(ByVal SourceGridManager As AADPGridManager) As Boolean

End Interface
