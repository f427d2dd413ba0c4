' Declares the library's shared enumerations. Members without an explicit value count up from 0,
' and the appended members continue those counts, so no two members of one enum share a number.
Option Explicit On

''' <summary>
''' Unknown is 0, the default. Because the first thirteen members take 0 to 12 in order, inserting
''' one above RadGothicHead would collide with HeadRectSide = 13.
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
    ' Members the PK libraries name (appended).
    HeadRectSide = 13
    SillEPSide = 14
    SillTrapSSide = 15
    SillEESide = 16
    SillRectSide = 17
    RadExtEyesideSide = 18
    HeadTrapSSide = 19
    RadQEyesideSide = 20
    HeadTrapTSide = 21
    RadGothicSide = 22
    HeadTrapBSide = 23
    HeadEEBSide = 24
End Enum

''' <summary>
''' Interior is 0, so a zero-initialized DoorLocations reads as Interior, not NotSpecified.
''' </summary>
Public Enum DoorLocations

    Interior
    Exterior
    NotSpecified
End Enum

Public Enum Desc_Sort
    PerUnit
    PerGlass
    ' Members the PK libraries name (appended).
    Line_Number = 5
    Window_Number = 6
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
    ' Members the PK libraries name (appended).
    OneAndHalf = 6
    OneAndOneQuarter = 7
    Exact = 8
    Butted = 9
    Mitered = 10
    ScarfMortised = 11
    NominalClosed = 12
    NominalFull = 13
    ActualFull = 14
    ActualClosed = 15
    ActualExtended = 16
    Corner = 17
    Tongue_and_Groove = 18
    Butt_Joint = 19
    Miter_Joint = 20
    None = 21
End Enum

Public Enum AngleUnitOfMeasure As Integer
    Degree
    Radian
End Enum

Public Enum AdpOffsetShapeVersion
    Original
    Clipper
    ' Members the PK libraries name (appended).
    RestrictNothing = 2
End Enum
