#Region " Enumerations"
#Region "Parametric Enumerations"
''' <summary>
''' Values are set explicitly, so reordering the members does not change their numbers.
''' </summary>
Public Enum OptionGroups
    Product = 0
    Frame = 1
    Glass = 2
    Sash = 3
    Grilles = 4
    Hardware = 5
    Screen = 6
    Jamb = 7
    IntCasing = 8
    ExtCasing = 9
    Wrapping_Other = 10
End Enum

''' <summary>
''' NotSet is the first member (0), so a field that has not been set reads NotSet.
''' </summary>
Public Enum WindowADPEqualSizingTypes
    NotSet
    Frame
    Glass
    GrilleLite
    ' Members the PK libraries name (appended).
    GrilleBarCells = 4
    PixelUnits = 5
    ' Members the PK libraries name (appended).
    MasterAssigned = 12
End Enum

''' <summary>
''' NotSet is the first member (0), so a field that has not been set reads NotSet.
''' </summary>
Public Enum WindowADPProportionalSizingTypes
    NotSet
    Frame
    Glass
    ' Members the PK libraries name (appended).
    PixelUnits = 3
End Enum

Public Enum GrillePatternStandardProperties As Integer
    NumberWide = 0
    NumberHigh = 1
    RadiusBarCount = 2
    SpokeBarCount = 3
    ' Members the PK libraries name (appended).
    RadBarCount = 8
End Enum

#End Region
''' <summary>
''' When the field is not set, it reads None (0).
''' </summary>
Public Enum Orientation As Integer
    None = 0
    Sill = 1
    LeftSide = 2
    Head = 3
    RightSide = 4
    LeftStepHead = 5
    RightStepHead = 6
    OctagonHead = 7
    ' Members the PK libraries name (appended).
    Right = 8
    Left = 9
    Hook = 10
    Jack = 11
    Bottom = 12
    Interior = 13
    NotSpecified = 14
    LeftHead = 15
    RightHead = 16
    NA = 17
    VerticalUp = 18
    VerticalDown = 19
    HorizontalRight = 20
    HorizontalLeft = 21
    cleftset = 22
    crightset = 23
    cfoot = 24
    chead = 25
    cradial = 26
    ctop = 27
    cpoly = 28
    Jamb = 29
    Turnout = 30
    Headjoin = 31
End Enum

''' <summary>
''' Represents the sash options available in Paradigm 6.
''' </summary>
Public Enum SashOptions
    Left_Sash_Fixed = 0
    Left_Sash_Operating = 1
    Right_Sash_Fixed = 2
    Right_Sash_Operating = 3
End Enum

''' <summary>
''' Represents the various hinge sides available.
''' </summary>
Public Enum HingeSides
    ''' <summary>
    ''' NotSpecified is 2, not 0, so a field that has not been set reads Left.
    ''' </summary>
    Left = 0
    Right = 1
    NotSpecified = 2
    ' Members the PK libraries name (appended).
    NotSet = 6
End Enum

Public Enum PanelTypes As Integer
    Primary = 0
    Secondary = 1
End Enum

''' <summary>
''' When the field is not set, it reads NotDefined (0).
''' </summary>
Public Enum PocketLocations As Integer
    NotDefined = 0
    Left = 1
    Right = 2
End Enum

Public Enum ReasonsForBOMGeneration
    BOM = 0
    Pricing = 1
    ' Members the bill of materials PK library (110, 145, 182) names (appended).
    [Production]
End Enum

''' <summary>
''' When the field is not set, it reads NotSet (0).
''' </summary>
Public Enum GeneralShapeTypes As Integer
    NotSet = 0
    Rectangle = 1
    Polygon = 2
    Radius = 3
    Special = 4
    ' Members the PK libraries name (appended).
    UnitedInch = 5
    ' Members the PK libraries name (appended).
    RightTriangle = 6
    ' Members the PK libraries name (appended).
    Arch = 14
    Circular = 15
    Null = 16
    Rectangular = 17
    Roof = 18
    Tapered_Triangle = 19
    Triangular = 20
End Enum
#End Region
