' A concrete cross-section ADP that adds nothing to its inherited behaviour.
Imports WeltaRia.Interface
Imports ZALDETIA.SharedLibrary
Public Class GenericCrossSectionADP
    Inherits ACrossSectionADP

#Region " CONSTRUCTOR "
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

End Class
