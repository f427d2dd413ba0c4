#Region "Locations as enumerations"
''' <summary>specifies a location to be offset</summary>
Public Enum OffsetLocations As Integer
    ''' <summary>offsets all sides/heads</summary>
    Side  ' 0
    ''' <summary>
    ''' No member has an explicit value, so inserting any member renumbers everything after it.
    ''' </summary>
    LSide
    RSide
    Head
    Sill

    ''' <summary>
    ''' Each five-member block keeps the order Side, LSide, RSide, Head, Sill. That puts every
    ''' block start on a multiple of 5: LowerSide is 5, UpperSide 10 and FixedSide 35.
    ''' </summary>
    LowerSide
    LowerLSide
    LowerRSide
    LowerHead
    LowerSill

    UpperSide
    UpperLSide
    UpperRSide
    UpperHead
    UpperSill

    ''' <summary>
    ''' This LeftSide has the value 15. It is not the same as Orientation.LeftSide, which is 2.
    ''' </summary>
    LeftSide
    LeftLSide
    LeftRSide
    LeftHead
    LeftSill

    CenterSide
    CenterLSide
    CenterRSide
    CenterHead
    CenterSill

    RightSide
    RightLSide
    RightRSide
    RightHead
    RightSill

    OperatingSide
    OperatingLSide
    OperatingRSide
    OperatingHead
    OperatingSill

    FixedSide
    FixedLSide
    FixedRSide
    FixedHead
    FixedSill

    DistanceBetweenGlass
    DistanceBetweenLeftGlass
    DistanceBetweenRightGlass
    DistanceBetweenUpperCenterGlass
    DistanceBetweenCenterLowerGlass

    ''' <summary>
    ''' This block has seven members, which breaks the five-step pattern. FixedInterlock is 45,
    ''' OperatingAstrigal is 51 and LeftCenterLeftInterlock is 52.
    ''' </summary>
    FixedInterlock
    OperatingInterlock
    LeftInterlock
    RightInterlock
    CenterLeftInterlock
    CenterRightInterlock
    OperatingAstrigal

    LeftCenterLeftInterlock
    LeftCenterRightInterlock
    LeftCenterHead
    LeftCenterSill

    RightCenterLeftInterlock
    RightCenterRightInterlock
    RightCenterHead
    RightCenterSill

    ''' <summary>
    ''' The louver members come last, running from LouverTopOffset (60) to LouverBottomOffset
    ''' (63).
    ''' </summary>
    LouverTopOffset
    LouverOverlap
    LouverHeight
    LouverBottomOffset

End Enum
#End Region
