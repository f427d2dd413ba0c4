' Declares a list of tip-to-tip layer ADPs with searches by layer name and by type, plus a
' membership test for an ADP.
Imports System.Collections.Generic

Public Interface ITipToTipLayerADPList(Of T As ITipToTipLayerADP)
    Inherits IList(Of T)
    Inherits IEnumerable(Of T)
    Inherits ICollection(Of T)

    ''' <summary>
    ''' Reports success as a Boolean and passes the match back through the ByRef argument, which is
    ''' typed to the interface rather than to T.
    ''' </summary>
    Function FindByLayerName(ByVal SourceLayerName As String, ByRef TargetTipToTipLayerADP As ITipToTipLayerADP) As Boolean
    Function FindByTipToTipType(ByVal SourceTipToTipType As TipToTipTypes, ByRef TargetTipToTipLayerADP As ITipToTipLayerADP) As Boolean
    Function ToArray() As T()
    ''' <summary>
    ''' Takes a plain ADP rather than a layer entry.
    ''' </summary>
    Function ContainsADP(ByVal SourceADP As AAdvacnedDrawingParametric) As Boolean

End Interface
