' Concrete AADPGridManager subclass whose only member is a parameterless constructor calling the
' base one.
Imports DataAccessInterface
Imports System.Data.Common

Public Class GenericADPGridManager
	Inherits AADPGridManager

#Region "Constructors"

	Public Sub New()
		MyBase.New()
	End Sub
#End Region

End Class
