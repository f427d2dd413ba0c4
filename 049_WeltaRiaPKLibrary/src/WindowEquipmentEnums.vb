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
End Enum

''' <summary>
''' NotSet is the first member (0), so a field that has not been set reads NotSet.
''' </summary>
Public Enum WindowADPProportionalSizingTypes
    NotSet
    Frame
    Glass
End Enum

Public Enum GrillePatternStandardProperties As Integer
    NumberWide = 0
    NumberHigh = 1
    RadiusBarCount = 2
    SpokeBarCount = 3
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
End Enum
#End Region
