' Lists the dimension sets, each with an explicit value running without gaps from 1 to 27, so a
' member's stored number stays fixed even if members are reordered.
Option Explicit On
Imports ZALDETIA.CommonLibrary

''' <summary>
''' No member is 0, so an unassigned DimensionSets variable matches no named set.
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
    ' Members the PK libraries name (appended).
    ActualDimension = 9
    Width = 10
    InchesHighPrecision = 11
    MAIN = 12
    WorkingOpening = 13
    FGV = 14
    OverallDimensions1 = 15
    Rough = 16
    DS_WIDEST = 17
    RectOnly = 18
    DimensionSet_1 = 19
    NominalDimensions = 20
    eTotalOutsideDimension = 21
    Inches = 22
    Insert_Outsert = 23
    ' Members the PK libraries name (appended).
    Unit = 24
    Both = 25
    NominalOrPricing = 26
    IndependentlyDimensioned = 27
End Enum
