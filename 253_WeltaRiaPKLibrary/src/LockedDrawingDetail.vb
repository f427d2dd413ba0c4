Imports WeltaRia.PKLibrary.Utility
Imports DorroTo.RenderControl.Primes

''' <summary>
''' This represents an ADP detail that just says Locked in it.
''' </summary>
''' <remarks>This can be used to place a fixed top and bottom in other ADPs.</remarks>
<Obsolete("This has been flagged for possible removal in the future.")> _
Public Class LockedDrawingDetail
  Inherits AADPDrawingDetail

#Region "Methods"
  ''' This will draw the detail.
  ''' <summary>
  ''' This will draw the detail.
  ''' </summary>
  ''' <param name="TargetADP"></param>
  ''' <remarks></remarks>
  Public Overrides Function DrawMe(ByVal TargetADP As PKLibrary.AAdvacnedDrawingParametric) As System.Collections.ArrayList
    Dim aOutputList As New ArrayList(MyBase.DrawMe(TargetADP))
    'Create the layer.
    Dim oLayer As New LayerContainer("Locked Detail")
    'Place the locked message on it.
    oLayer.AddPrime(New DrawText(CType(TargetADP.StartX, Single), CType(TargetADP.StartY, Single), 10, System.Drawing.Color.White, "Locked", "Arial", 0, 0))
    'Add the layer to the output
    aOutputList.Add(oLayer)
    Return aOutputList
  End Function

#End Region

End Class
