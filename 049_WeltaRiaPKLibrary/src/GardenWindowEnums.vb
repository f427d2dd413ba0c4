' Defines the keep-or-grow sizing choices and the numbered parametric properties of garden
' windows.
#Region "Garden Window Enumerations"
Public Enum KeepGrowOptions As Integer
    KeepSize = 0
    GrowSize = 1
    ' Members the PK libraries name (appended).
    EnforceGrowSize = 2
    NoGrowSize = 3
End Enum
#End Region
#Region "Garden Window Parametric Properties Enumerations"
Public Enum StandardGardenWindowProperties
    ''' <summary>
    ''' Implicit numbering takes GardenWindowSlope to 11, so the explicit block starting at
    ''' OverallWidth = 12 continues without a gap. Adding an implicit member above it would make two
    ''' names share a value.
    ''' </summary>
    NumberWide = 0
    OverallFrameWidth
    OverallFrameHeight
    OverallFlankerWidth
    FlankerUnitsFrameWidth
    FlankerUnitsFrameHeight
    FlankerShortSideHeight
    CenterUnitsFrameWidth
    CenterUnitsFrameHeight
    TransomCenterUnitFrameHeight
    TransomCenterUnitFrameWidth
    GardenWindowSlope
    ' Members the PK libraries name (appended).
    OverallWidth = 12
    TotalUnitWidth = 13
    TotalTransomCenterUnitWidth = 14
    OverallHeight = 15
    SlantedUnitAndFlankerHeight = 16
    FlankerUnitWidth = 17
    CenterUnitFrameHeight = 18
    FlankerUnitFrameShortSide = 19
End Enum

#End Region
