''' <summary>
''' Holds the shared enumerations and one reporting-settings structure used across the parametric
''' drawing library. Most enums give explicit numbers, so a value keeps its meaning through integer
''' conversion even if members are reordered. ExtendedTwoDimensionalShapes gives none, so its
''' members are numbered from zero by position (Square = 0 through ScaleneTriangle = 5). Several
''' enums put their unset member at a nonzero value, so a variable left at its default reads as a
''' real option.
''' </summary>
Public Enum ExtendedTwoDimensionalShapes
    Square
    Rectangle
    RightTriangle
    EquilateralTriangle
    IsocelesTriangle
    ScaleneTriangle
End Enum

''' <summary>
''' Values are explicit and out of declaration order (Rectangle = 1, ExtendedRightTriangle = 3,
''' ExtendedIsoscelesTriangle = 4, RightTriangle = 5), so never infer a shape from its position;
''' only NotSpecified is zero, which is what an unassigned shape holds.
''' </summary>
Public Enum ExtendedShapes
    NotSpecified = 0
    Rectangle = 1
    RightTriangle = 5
    ExtendedRightTriangle = 3
    IsoscelesTriangle = 11
    ExtendedIsoscelesTriangle = 4
    ClippedCorner = 6
    DoubleClippedCorner = 7
    Hexagon = 29
    Octagon = 8
    HalfRound = 12
    ExtendedHalfRound = 14
    QuarterRound = 13
    ExtendedQuarterRound = 15
    Eyebrow = 18
    ExtendedEyebrow = 16
    QuarterEyebrow = 19
    ExtendedQuarterEyebrow = 17
    ThreeRadiusEllipse = 21
    ExtendedThreeRadiusEllipse = 22
    QuarterEllipse = 23
    ExtendedQuarterEllipse = 24
    GothicEyebrow = 26
    ExtendedGothicEyebrow = 27
    FullCircle = 20
    FullOval = 25
    Diamond = 30
    ExtendedOgeeEyebrow = 37
    ExtendedInverseEyebrow = 1000
    ''' <summary>
    ''' Codes from 10000 name an outside and an inside form; in many triples the last digit marks
    ''' the pairing (ArchOutArchIn = 10001, ArchOutRectIn = 10002, RectOutArchIn = 10003), but not
    ''' all do (ArchOutInvArchIn = 10021), so match on members, not digit arithmetic.
    ''' </summary>
    StandardRect = 10000
    ArchOutArchIn = 10001
    ArchOutRectIn = 10002
    RectOutArchIn = 10003
    InvArchOutInvArchIn = 10011
    InvArchOutRectIn = 10012
    RectOutInvArchIn = 10013
    ArchOutInvArchIn = 10021
    InvArchOutArchIn = 10022
    QuarterArchOutQuarterArchIn = 10031
    QuarterArchOutRectIn = 10032
    RectOutQuarterArchIn = 10033
    InvQuarterArchOutInvQuarterArchIn = 10041
    InvQuarterArchOutRectIn = 10042
    RectOutInvQuarterArchIn = 10043
    QuarterArchOutInvQuarterArchIn = 10051
    InvQuarterArchOutQuarterArchIn = 10052
    OgeeOutOgeeIn = 10061
    OgeeOutRectIn = 10062
    RectOutOgeeIn = 10063
    InvOgeeOutInvOgeeIn = 10071
    InvOgeeOutRectIn = 10072
    RectOutInvOgeeIn = 10073
    OgeeOutInvOgeeIn = 10081
    InvOgeeOutOgeeIn = 10082
    HalfOgeeOutHalfOgeeIn = 10091
    HalfOgeeOutRectIn = 10092
    RectOutHalfOgeeIn = 10093
    InvHalfOgeeOutInvHalfOgeeIn = 10101
    InvHalfOgeeOutRectIn = 10102
    RectOutInvHalfOgeeIn = 10103
    HalfOgeeOutInvHalfOgeeIn = 10111
    InvHalfOgeeOutHalfOgeeIn = 10112
    GothicOutGothicIn = 10121
    GothicOutRectIn = 10122
    RectOutGothicIn = 10123
    InvGothicOutInvGothicIn = 10131
    InvGothicOutRectIn = 10132
    RectOutInvGothicIn = 10133
    GothicOutInvGothicIn = 10141
    InvGothicOutGothicIn = 10142
    QuarterGothicOutQuarterGothicIn = 10151
    QuarterGothicOutRectIn = 10152
    RectOutQuarterGothicIn = 10153
    InvQuarterGothicOutInvQuarterGothicIn = 10161
    InvQuarterGothicOutRectIn = 10162
    RectOutInvQuarterGothicIn = 10163
    QuarterGothicOutInvQuarterGothicIn = 10171
    InvQuarterGothicOutQuarterGothicIn = 10172
    BulletRail = 10181
    StandardVerticalRect = 10191
    StandardHorizontalRect = 10192
    FrenchOgeeOutFrenchOgeeIn = 10201
    FrenchOgeeOutRectIn = 10202
    RectOutFrenchOgeeIn = 10203
    TrueCircleRail = 10211
    PeakedOutInvPeakedIn = 10221
    ScallopOutInvScallopIn = 10231
    RectOutDoubleArchIn = 10243
    ArchDefRectOutArchDefRectIn = 15001
End Enum


''' <summary>
''' NotSpecified is 2, so a default-initialized orientation is Horizontal, not unspecified.
''' </summary>
Public Enum GeneralOrientations
    Horizontal = 0
    Vertical = 1
    NotSpecified = 2
End Enum
Public Enum RuleSections
    Condition = 0
    Value = 1
End Enum
Public Enum TrackEndTypes
    NotSpecified = 0
    TrackEnd = 1
    Pocket = 2
End Enum
Public Enum RuleVariableTypes
    Dimension = 0
    Question = 1
End Enum
''' <summary>
''' NotSpecified is 2; a default value reads as StandardList.
''' </summary>
Public Enum TwoDimensionalShapeMetadataLists
    StandardList = 0
    RailList = 1
    NotSpecified = 2
End Enum
''' <summary>
''' Numbers do not follow severity: Warning (2) is greater than HardError (1), so compare members
''' directly instead of with &lt; or &gt;.
''' </summary>
Public Enum StatusErrorLevels
    OK = 0
    HardError = 1
    Warning = 2
End Enum

Public Enum ParentADPTypes
    NotSpecified = 0
    Generic = 1
    FullManagement = 2
End Enum

''' <summary>
''' NotSet is 2; a default value reads as Ascending.
''' </summary>
Public Enum RatingSortOrder
    Ascending = 0
    Descending = 1
    NotSet = 2
End Enum
Public Enum RecalculationDirections
    Unknown = 0
    FromCurrent = 1
    FromParent = 2
    FromChild = 3
    FromSibling = 4
End Enum
Public Enum RecalculationMethods
    NotSpecified = 0
    Standard = 1
    FromParent = 2
    FromChild = 3
End Enum

Public Enum MeasurementSizingMethods
    NotSpecified = 0
    Standard = 1
    Fixed = 2
    Proportional = 3
End Enum
''' <summary>
''' Fields start at 0, False and Nothing; the text override stays Nothing unless set, and being a
''' structure, each assignment copies every field.
''' </summary>
Public Structure StandardDimensionReportingLocations
    Public DecimalTolerance As Integer
    Public ShowComponentDimensions As Boolean
    Public Width As Boolean
    Public Height As Boolean
    Public Radius As Boolean
    Public Shape As Boolean
    Public ShowGeneralReport As Boolean
    Public ELMReportingOffset As Double
    Public ELMLength As Boolean
    Public ELMLengthTextOverride As String
End Structure
