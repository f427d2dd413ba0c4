#Region " General Shape Parametric "

#End Region
