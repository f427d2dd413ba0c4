''' <summary>
''' StandardTemplateMeasurements enumeration
''' </summary>
''' <remarks></remarks>
Public Enum StandardTemplateMeasurements
    ''' <summary>
    ''' Members are numbered from zero in declaration order, so OverallWidth is 0 and TallSide is
    ''' 18, and reordering changes their values.
    ''' </summary>
    OverallWidth
    OverallHeight
    ShortSide
    HeadLength
    PitchAngle
    RoofPitchRise
    RoofPitchRun
    Radius
    DynamicRadius
    MinorRadius
    MajorRadius
    RadiusRise
    CompoundWidth
    CompoundHeight
    OverallSizeWidth
    OverallSizeHeight
    ComponentWidth
    ComponentHeight
    TallSide
End Enum
