Option Explicit On

''' <summary>
''' Unknown is 0, so it is the value of any unset field.
''' </summary>
Public Enum ComponentJointTypes
    Unknown
    RectSill
    RectHead
    PolyPointHead
    PolyPointSill
    PolyTrapSSide
    PolyTrapTSide
    PolyClipHead
    PolyParaSill
    RadEyeSill
    RadQEyeTSide
    RadExtEyeSide
    RadGothicHead
End Enum

''' <summary>
''' Interior is 0 and therefore the default; NotSpecified has to be assigned explicitly.
''' </summary>
Public Enum DoorLocations

    Interior
    Exterior
    NotSpecified
End Enum

Public Enum Desc_Sort
    PerUnit
    PerGlass
End Enum

Public Enum AdditionalDetailTypes
    Frame
    Daylight_Opening
    Interlock
    None
End Enum


Public Enum ConstructionType As Integer
    Miter
    LapSillThrough
    LapHeadThrough
    LapSideThrough
    LapThroughClockwise
    Tenon
End Enum

Public Enum AngleUnitOfMeasure As Integer
    Degree
    Radian
End Enum

Public Enum AdpOffsetShapeVersion
    Original
    Clipper
End Enum
