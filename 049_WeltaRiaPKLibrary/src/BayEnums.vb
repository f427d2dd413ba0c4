' Defines numbered codes for sunroom wall shapes and for the parametric properties of bay and bow
' units; because the bay and bow lists are numbered implicitly, the order of their members fixes
' each value.
#Region "Stacked Enumerations"
Public Enum SunroomWallType
    GableA = 0
    GableB = 1
    GableC = 2
    StudioA = 3
    StudioB = 4
    StudioC = 5
    ' Members the PK libraries name (appended).
    StudioWallA = 6
    StudioWallB = 7
    StudioWallC = 8
    GableWallA = 9
    GableWallB = 10
    GableWallC = 11
    IsocelesTriangle = 12
    RightTriangle = 13
    Trapazoid = 14
    Gable_Rectangular = 15
    Rectangular = 16
    HalfRounded = 17
End Enum

#End Region
#Region "Stacked Bay and Bow Properties"
Public Enum StandardBayProperties
    ''' <summary>
    ''' Each member after NumberWide takes the next integer, so CenterUnitFrameHeight is 14 and the
    ''' explicit FlankerUnitsFrameWidth = 15 follows on without a gap. Adding an implicit member
    ''' above it would give two names the value 15.
    ''' </summary>
    NumberWide = 0
    AngleOfDeflection
    Projection
    OverallOpeningWidth
    OverallOpeningHeight
    OverallFrameWidth
    OverallFrameHeight
    FlankerUnitOpeningWidth
    FlankerUnitOpeningHeight
    FlankerUnitFrameWidth
    FlankerUnitFrameHeight
    CenterUnitOpeningWidth
    CenterUnitOpeningHeight
    CenterUnitFrameWidth
    CenterUnitFrameHeight
    ' Members the PK libraries name (appended).
    FlankerUnitsFrameWidth = 15
    FlankerUnitsOpeningWidth = 16
    FlankerUnitsFrameHeight = 17
End Enum

Public Enum StandardBowProperties
    ''' <summary>
    ''' Numbered implicitly from 0 to 10, so UnitFrameHeight is 10, and moving a member changes its
    ''' value.
    ''' </summary>
    NumberWide = 0
    AngleOfDeflection
    Projection
    OverallOpeningWidth
    OverallOpeningHeight
    OverallFrameWidth
    OverallFrameHeight
    UnitOpeningWidth
    UnitOpeningHeight
    UnitFrameWidth
    UnitFrameHeight
End Enum

#End Region
