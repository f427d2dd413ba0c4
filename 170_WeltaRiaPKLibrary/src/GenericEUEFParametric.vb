' Concrete EUEF parametric that adds no members and uses the inherited recalculation routing
' unchanged.
Imports System.Drawing.Drawing2D
Imports WeltaRia.PKLibrary.PKShared
Public Class GenericEUEFParametric : Inherits AEUEFParametric

#Region "Varaibles"


#End Region

#Region "Properties"


#End Region

#Region "Constructors"

#End Region

#Region "Functions"


#End Region

#Region "IDisposable Interface"


#End Region

End Class
