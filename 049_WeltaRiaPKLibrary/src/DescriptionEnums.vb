#Region "Description Enumerations"
''' <summary>
''' Full is 0, so a new Struct_SubDescriptions reports Full until Location is set.
''' </summary>
Public Enum Location As Integer
    Full = 0
    Left = 1
    Right = 2
    Center = 3
    Left_Center = 4
    Right_Center = 5
    Top = 6
    Bottom = 7
End Enum

Public Enum LinePointLocation As Integer
    StartPoint = 0
    EndPoint = 1
    ' Members the PK libraries name (appended).
    IsPoint1 = 2
End Enum

''' <summary>
''' NotSpecified is 0 and is the default. None is a separate member with the value 6.
''' </summary>
Public Enum MullIntersectionActions
    NotSpecified
    FillWithVertical
    FillWithHorizontal
    FillWithShortest
    FillWithLongest
    FillWithThroughMull
    None
    ' Members the PK libraries name (appended).
    DoNothing = 8
    UseFromOldMulls_BiggestDimension = 9
    UseFromOldMulls_Horizontal = 10
    UseFromOldMulls_OrientationTowardsContin = 11
    UseFromOldMulls_SmallestDimension = 12
    UseFromOldMulls_Vertical = 13
End Enum

Public Enum TopDownDrawingLocations
    Right
    Below
    ' Members the PK libraries name (appended).
    Left = 3
    Top = 4
End Enum

''' <summary>
''' None is 0, so a value that has not been set means no rounding direction.
''' </summary>
Public Enum RoundingDirections As Integer
    None = 0
    Nearest = 1
    Up = 2
    Down = 3
    ' Members the bill of materials PK library (110, 145, 182) names (appended).
    [Closest]
    [Off]
    [RD_1_Up]
    [RoundUp]
    [UpOrDown]
    ' Members the PK libraries name (appended).
    Normal = 4
    rdNearest = 5
    ToEven = 6
    kRoundClosest = 7
    RoundNone = 8
    StraightFiveUp = 9
    Absolute = 10
    toCeil = 11
    OutputFormatted = 12
    ToNearest = 13
    UpToNearest = 14
    CurrentOption = 15
    RoundToNearest = 16
    ToIncrement = 17
    ' Members the PK libraries name (appended).
    eNORMAL = 18
    ddNearest = 19
End Enum

Public Enum DrawingProportionTypes
    Bottom_Frame_Proportion
    Left_Frame_Proportion
    Flanker_Frame_Proportion
    ' Members the PK libraries name (appended).
    [Custom] = 4
    Left_and_Right_Proportion_Settable = 5
    Non_Divided_Glass_Width = 6
End Enum

Public Enum VentFrameSizingMethod
    FramePropToGlassProp
    VentingSizeToGlassSize
End Enum


#End Region
