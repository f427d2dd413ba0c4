''' <summary>
''' Three enumerations name standard measurements for bay, bow and garden window layouts, each
''' numbered consecutively from zero so a member's value equals its position.
''' </summary>
Public Enum StandardBayProperties As Integer
    NumberWide = 0
    AngleOfDeflection = 1
    Projection = 2
    OverallOpeningWidth = 3
    OverallOpeningHeight = 4
    OverallFrameWidth = 5
    OverallFrameHeight = 6
    FlankerUnitOpeningWidth = 7
    FlankerUnitOpeningHeight = 8
    FlankerUnitFrameWidth = 9
    FlankerUnitFrameHeight = 10
    CenterUnitOpeningWidth = 11
    CenterUnitOpeningHeight = 12
    CenterUnitFrameWidth = 13
    CenterUnitFrameHeight = 14
End Enum

''' <summary>
''' Values 7 to 10 cover a single unit size, where the bay list splits them into flanker and center
''' units.
''' </summary>
Public Enum StandardBowProperties As Integer
    NumberWide = 0
    AngleOfDeflection = 1
    Projection = 2
    OverallOpeningWidth = 3
    OverallOpeningHeight = 4
    OverallFrameWidth = 5
    OverallFrameHeight = 6
    UnitOpeningWidth = 7
    UnitOpeningHeight = 8
    UnitFrameWidth = 9
    UnitFrameHeight = 10
End Enum

''' <summary>
''' Numbering differs from the other two lists, so OverallFrameWidth is 1 here but 5 there; don't
''' convert between them by value.
''' </summary>
Public Enum StandardGardenWindowProperties As Integer
    NumberWide = 0
    OverallFrameWidth = 1
    OverallFrameHeight = 2
    OverallFlankerWidth = 3
    FlankerUnitsFrameWidth = 4
    FlankerUnitsFrameHeight = 5
    FlankerShortSideHeight = 6
    CenterUnitsFrameWidth = 7
    CenterUnitsFrameHeight = 8
    TransomCenterUnitFrameHeight = 9
    TransomCenterUnitFrameWidth = 10
    GardenWindowSlope = 11
End Enum
