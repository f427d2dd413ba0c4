#Region "Sash Split Enumeration"
''' <summary>
''' Windowset is 0, so it is the scope used when none is set.
''' </summary>
Public Enum SashSplitApplicationScopes
    Windowset
    Window
End Enum
#End Region
