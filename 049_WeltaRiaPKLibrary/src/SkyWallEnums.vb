#Region "Skywall Enumerations"
''' <summary>
''' Only the first member has an explicit value. The rest run 1 to 8, so inserting a member
''' shifts every later number.
''' </summary>
Public Enum SkyWallStandardProperties
    ' We don't need SkyWallType as we are storing the category separately
    ' now.
    AngleOfDeflection = 0
    Projection
    FaceHeight
    TransomHeight
    OverallFrameHeight
    OverallFrameWidth
    PitchRise
    PitchRun
    PitchEntry
    ' Members the PK libraries name (appended).
    TransomRise = 9
    TransomRun = 10
    AngleEntryType = 11
End Enum

#End Region
#Region "Skywall Description Enumerations"
''' <summary>
''' When the field is not set, it reads AngleOfDeflection (0).
''' </summary>
Public Enum SkyWallAngleEntryType
    AngleOfDeflection
    Slope
    ' Members the PK libraries name (appended).
    PitchRiseRun = 2
    AOD = 3
End Enum
Public Enum SkyWallJointDrawingType
    NotSpecified
    MergeMiter
    ' Members the PK libraries name (appended).
    MergedMiteredJoint = 2
End Enum
#End Region
