' Concrete grid manager factory that takes all its behavior from AGridManagerFactory.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports ZALDETIA.SharedLibrary
Imports WeltaRia


Public Class GridManagerFactory
    Inherits AGridManagerFactory
End Class
