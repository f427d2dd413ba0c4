#Region "Sash Split Enumeration"
''' <summary>
''' Windowset is 0, so it is the scope used when none is set.
''' </summary>
Public Enum SashSplitApplicationScopes
    Windowset
    Window
    ' Members the PK libraries name (appended).
    AllWindows = 3
    CustomWindows = 4
    [Set] = 5
    Unit = 6
End Enum
#End Region
