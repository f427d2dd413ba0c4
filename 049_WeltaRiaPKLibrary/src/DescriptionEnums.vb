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
End Enum

Public Enum TopDownDrawingLocations
    Right
    Below
End Enum

''' <summary>
''' None is 0, so a value that has not been set means no rounding direction.
''' </summary>
Public Enum RoundingDirections As Integer
    None = 0
    Nearest = 1
    Up = 2
    Down = 3
End Enum

Public Enum DrawingProportionTypes
    Bottom_Frame_Proportion
    Left_Frame_Proportion
    Flanker_Frame_Proportion
End Enum

Public Enum VentFrameSizingMethod
    FramePropToGlassProp
    VentingSizeToGlassSize
End Enum


#End Region
