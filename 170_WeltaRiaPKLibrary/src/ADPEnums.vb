''' <summary>
''' Integer-backed enumerations that select drawing, grid, group, pairing, component and measurement
''' options, with no behaviour of their own. Every member except those of DimensionReportingTypes
''' has an explicit value, so any code that converts these options to or from integers relies on
''' each member keeping its number.
''' </summary>
Public Enum ADPAssignedItemTypes
    NotSpecified = 0
    Window = 1
    Windowset = 2
    WindowGroup = 3
    Mull = 4
End Enum
Public Enum ADPCellFillOptions
    Absolute = 0
    Flood = 1
    Proportional = 2
End Enum

Public Enum ADPDrawingTypes
    Standard = 0
    Dashed = 1
End Enum
''' <summary>
''' The column and row sizing methods have the same member names and values, so converting one to
''' the other through its integer maps each member to its same-named counterpart.
''' </summary>
Public Enum ADPGridManagerColumnSizingMethods
    Absolute = 0
    Percentage = 1
    FixedPercentage = 2
    Fill = 3
End Enum
Public Enum ADPGridManagerRowSizingMethods
    Absolute = 0
    Percentage = 1
    FixedPercentage = 2
    Fill = 3
End Enum
''' <summary>
''' These values match ADPGroupSizingMethods member for member, so KeepSize and GrowSize convert
''' between the two by integer unchanged.
''' </summary>
Public Enum ADPGridSizingMethods
    KeepSize = 0
    GrowSize = 1
End Enum
Public Enum ADPGroupSizingMethods
    KeepSize = 0
    GrowSize = 1
End Enum
Public Enum ADPManagerTypes
    NotSpecified = 0
    SetManager = 1
    GridManager = 2
    PairManager = 3
    GroupManager = 4
End Enum

Public Enum ADPPairingMethods
    NotSpecified = 0
    Top = 1
    Bottom = 2
    Left = 3
    Right = 4
End Enum

Public Enum AdvancedDrawingParametricTypes ' Do not exceed 19 characters
    NotSpecified = 0
    GeneralShape = 1
    StandardFrame = 2
    StandardSash = 3
    StandardSlab = 4
    StandardGlass = 5
    'UDO Types
    SnRDoorSystem = 6
    SnRDoor = 7
    SnRSlab = 8
    SnRStile = 9
    SnRRail = 10
    SnRContinuousIntermediateRail = 11
    SnRConfigurationPanel = 12
    SnRGlassPanel = 13
    SnRWoodPanel = 14
    SnRSpecialPanel = 15
    SnRIntermediateRail = 16
    SnRIntermediateStile = 17
End Enum
Public Enum BisectionSplitOptions
    StileSplitsRail = 0
    RailSplitsStile = 1
End Enum
Public Enum CappingOptions
    Standard = 0
    Extend = 1
End Enum
Public Enum ComponentLocations
    NotSpecified = 0 ' Do not use this reserved for special cases
    LeftSide = 1
    RightSide = 2
    Head = 3
    Sill = 4
    LeftHead = 5
    RightHead = 6
    LeftSill = 7
    RightSill = 8
End Enum
Public Enum ComponentPairingDetailPairingMethods
    Standard = 0
    Mitered = 1
End Enum
Public Enum ComponentTypes
    Line = 0
    Radius = 1
End Enum
Public Enum ContainerParametricTypes ' Do not exceed 19 characters
    NotSpecified = 0
    GenericContainer = 1
    GridItem = 2
    GridLayout = 3
End Enum

''' <summary>
''' No values are given here, so the members take 0 through 4 in declaration order, and reordering
''' or inserting a member renumbers every member after it.
''' </summary>
Public Enum DimensionReportingTypes
    Length
    Width
    Height
    Radius
    SweepAngle
End Enum
Public Enum DimensionTextOrientations
    ''' <summary>
    ''' This is the only member and it is 0, which is also the value of an uninitialized variable of
    ''' this type.
    ''' </summary>
    MatchAngle = 0
End Enum
Public Enum DrawingDirections
    Clockwise = 0
    CounterClockwise = 1
End Enum
Public Enum ELMParametricTypes
    NotSpecified = 0
    Standard = 1
    Dynamic = 2
    ELMChain = 3
End Enum
Public Enum ExtendedMeasurementTypes
    Width = 0
    Height = 1
    Other = 2
    CalloutWidth = 3
    CalloutHeight = 4
    Radius = 5
    ShortSide = 6
    HeadLength = 7
    Face = 8
    CalloutFace = 9
    SashSplit = 10
    CustomSashSplit = 11
    FacingDirection = 12
    MinorRadius = 13
    MajorRadius = 14
    MinorAngle = 15
    MajorAngle = 16
    XAxis = 17
    YAxis = 18
    RadiusPointOffset = 19
    RoofPitchEntry = 20
    RoofPitchRise = 21
    RoofPitchRun = 22
    PitchOffset = 23
    PitchAngle = 24
    PitchedHeadLength = 25
    SideLength = 26
    AngleOfDeflection = 27
    Projection = 28
    LocationEntry = 29
    Location = 30
    HorizontalDistance = 31


    ''' <summary>
    ''' StartX and StartY sit in their own block from 10000, apart from the contiguous range 0 to
    ''' 31, so ordinary members can keep growing from 32 without colliding.
    ''' </summary>
    StartX = 10000
    StartY = 10001

    'Deprecated but still support:
    HeadRadius = 11000
    ''' <summary>
    ''' The head variants occupy 11000 to 11002 and the sill variants 11100 to 11102, so each side
    ''' keeps a separate block of values.
    ''' </summary>
    HeadMinorRadius = 11001
    HeadMajorRadius = 11002
    SillRadius = 11100
    SillMinorRadius = 11101
    SillMajorRadius = 11102
End Enum
