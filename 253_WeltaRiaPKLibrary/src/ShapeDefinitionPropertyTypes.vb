''' <summary>
''' ShapeDefinitionPropertyTypes enumeration
''' </summary>
''' <remarks></remarks>
Public Enum ShapeDefinitionPropertyTypes
    ''' <summary>
    ''' Members have no explicit values, so they are numbered from zero in declaration order, and
    ''' NotSpecified is zero.
    ''' </summary>
    NotSpecified

    ''' <summary>
    ''' Component totals, in all and split into line and radius kinds.
    ''' </summary>
    ComponentCount
    LineComponentCount
    RadiusComponentCount

    ''' <summary>
    ''' Line counts grouped by orientation, then split by sign below.
    ''' </summary>
    VerticalLineCount
    HorizontalLineCount
    SlopedLineCount

    PositiveVerticalLineCount
    NegativeVerticalLineCount
    PositiveHorizontalLineCount
    NegativeHorizontalLineCount

    XPositiveSlopedLineCount
    XNegativeSlopedLineCount
    YPositiveSlopedLineCount
    YNegativeSlopedLineCount

    ''' <summary>
    ''' A flag-style key among the counts; values in the property dictionary are stored as Object,
    ''' so they are not all numbers.
    ''' </summary>
    FirstYSlopedLinePositive

    PositiveSweepRadiusCount
    NegativeSweepRadiusCount

    MinorArcRadiusCount
    MajorArcRadiusCount

    SingleQuadrantRadiusCount
    DoubleQuadrantRadiusCount
    TripleQuadrantRadiusCount
    QuadQuadrantRadiusCount

    HalfCircleRadiusCount
    QuarterCircleRadiusCount

    ''' <summary>
    ''' Counts of the ways a radius meets a line.
    ''' </summary>
    FlushRadiusLineIntersectionCount
    PerpendicularRadiusLineIntersectionCount

    SymmetricalComponentPairCount
    LeftSideComponentCount
    RightSideComponentCount
    HeadComponentCount
    SillComponentCount

    ''' <summary>
    ''' The Has keys record whether a feature is present, not how many there are.
    ''' </summary>
    HasShortSide
    HasTallSide
    HasHeadLength
    HasRadius
    HasMajorRadius
    HasMinorRadius

End Enum
