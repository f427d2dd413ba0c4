Imports WeltaRia.ClassLibrary
Imports WeltaRia.Interface
Imports WeltaRia.CommonLibrary

''' <summary>
''' Class personality of dimensioning templates
''' </summary>
Public Class DimensioningTemplate
    Inherits ADimensioningTemplate

#Region "Constructors"

#End Region

End Class
