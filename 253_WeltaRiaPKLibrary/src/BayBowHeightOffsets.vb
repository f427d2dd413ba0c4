' Holds three height offsets, zero by default, and can hand itself with a windowset to a library
' class function during construction.
Imports System.Math
Imports System.Convert
Public Class BayBowHeightOffsets
    Public HeadOffset As Single = 0
    Public SeatOffset As Single = 0
    Public CustomOffset As Single = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal windowset As AWindowset)
        ' Without a windowset or its library object, all three offsets keep their zero defaults.
        If windowset Is Nothing OrElse windowset.LibraryObject Is Nothing Then Exit Sub
        windowset.LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "BayBowHeightOffsetInitialization", New Object(1) {windowset, Me})
    End Sub
End Class
