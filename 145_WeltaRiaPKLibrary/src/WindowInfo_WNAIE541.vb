' Holds a window reference and two pairs of Boolean flags; each pair's NotSet flag starts True and
' its value flag False, and the constructor only stores the window.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Class WindowInfo_WNAIE541
    Public oWindow As WeltaRia.AWindow
    Public CFNotSet_AcI439Cmag As Boolean = True
    Public CF_AcI439Cmag As Boolean
    Public CFNotSet_AcI439Ccomp As Boolean = True
    Public CF_AcI439Ccomp As Boolean

    <WeltaRia.JitInPKCachingAttribute>
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
    End Sub
  End Class

End Class
