Option Explicit On
Imports ZALDETIA.CommonLibrary

''' <summary>
''' Members start at 1, so a default value of 0 matches no member.
''' </summary>
Public Enum DimensionSets
    Frame = 1
    Glass = 2
    RoughOpening = 3
    Wrapping = 4
    WindowGroup = 5
    SubUnit = 6
    Sash = 7
    Windowset = 8
End Enum
