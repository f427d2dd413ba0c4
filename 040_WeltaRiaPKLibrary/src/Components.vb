#Region " Groups Structure "

#Region " Not Club "

#Region " Not Club and SimCut "

''' <summary>
''' Hold Information to represent a Grille Drilldown line in the BOM and Pricing
''' </summary>
Public Structure GrilleBreakDown
    ''' <summary>
    ''' These breakdown records are value types. An element read from a List or array is a copy,
    ''' so change the copy and assign it back. String fields start as Nothing, not "".
    ''' </summary>
    Public App As String
    Public AppColor As String
    Public Pattern As String
    Public Layout As String
    Public Desc As String
    ''' <summary>
    ''' Holds the ROW number of the drilldown if the bom
    ''' </summary>
    Public Row As Integer
    ''' <summary>
    ''' Holds the product-window number of the drilldown in the BOM
    ''' </summary>
    Public Unit As Integer
    ''' <summary>
    ''' Holds the total number of Daylight Opening of the product to which the glass row is belongs.
    ''' </summary>
    Public UnitNumberOfDO As Integer
    ''' <summary>
    ''' Specifies the Daylightopeing number of the product-window that contains the group in the unit
    ''' </summary>
    Public Rowposition As Integer
    ''' <summary>
    ''' Holds the  information of number of daylight opening 
    ''' </summary>
    Public DoNum As Integer
    ''' <summary>
    ''' Holds the information about the cycle ,product-window for the drilldown lines.
    ''' </summary>
    Public DOLocation As String
    ''' <summary>
    ''' Flag whether the line represents the first cycle of the row
    ''' </summary>
    Public RowFirstUnit As Boolean
    ''' <summary>
    ''' Flag whether the line represents the last cycle of the row
    ''' </summary>
    Public RowLastUnit As Boolean
    ''' <summary>
    ''' Flag whether the line represents the first daylight opening in the cycle of the row
    ''' </summary>
    Public RowFirstDO As Boolean
    ''' <summary>
    ''' Flag whether the line represents the last daylight opening in the cycle of the row
    ''' </summary>
    Public RowLastDO As Boolean
End Structure

#End Region

#Region " Simcut "

''' <summary>
''' Hold Information to represent a Hardware Drilldown line in the BOM and Pricing
''' </summary>
Public Structure HardwareBreakDown
    ''' <summary>
    ''' All fields start as Nothing, so an option that was never set reads as Nothing rather
    ''' than empty text.
    ''' </summary>
    Public Type As String
    Public Handle As String
    Public Lockset As String
    Public KeyedLock As String
    Public KeyedAlike As String
    Public Color As String
    Public SecondaryLock As String
    Public DoubleLock As String
    Public Egress As String
    Public CoastGuard As String
    Public BalanceCovers As String
    Public CrankCovers As String
    Public SashLifts As String
    Public SashFinish As String
    Public HingeType As String
    Public HingeFinish As String
    Public Description As String
    Public Prep As String
    Public DummyHandle As String
End Structure


#End Region

#End Region

Public Structure BlindsBreakdown

    Public Type As String
    Public Description As String
    Public FrameColor As String
    Public SlatColor As String

End Structure

#End Region

#Region " Not Club "

''' <summary>
''' A value type like GrilleBreakDown, with the same drilldown position fields and Row flags.
''' The count field is spelled DONum here and DoNum in GrilleBreakDown.
''' </summary>
Public Structure GlassBreakDown

    Public Glazing As String
    Public Type As String
    Public BreatherTube As String
    Public Tint As String
    Public Tempered As String
    Public Other As String
    Public Argon As String
    Public TintOther As String
    Public Obscure As String
    Public ObsLoc As String
    Public Strength As String
    Public Makeup As String
    Public Laminated As String
    Public Spacer As String
    ''' <summary>
    ''' Holds the ROW number of the drilldown if the bom
    ''' </summary>
    Public Row As Integer
    ''' <summary>
    ''' Holds the product-window number of the drilldown in the BOM
    ''' </summary>
    Public Unit As Integer
    ''' <summary>
    ''' Holds the total number of Daylight Opening of the product to which the glass row is belongs.
    ''' </summary>
    Public UnitNumberOfDO As Integer
    ''' <summary>
    ''' Specifies the Daylightopeing number of the product-window that contains the group in the unit
    ''' </summary>
    Public Rowposition As Integer
    ''' <summary>
    ''' Holds the  information of number of daylight opening 
    ''' </summary>
    Public DONum As Integer

#Region "  v2.0"
    Public Decorative As String
    Public CamingColor As String
    Public ExtPaneType As String
    Public ExtPaneTempered As String
    Public IntPaneType As String
    Public IntPaneTempered As String
    Public StandardThickness As String
    Public InsideLiteThick As String
    Public OutsideLiteThick As String
    Public Config As String
    Public Desc As String
#End Region

    ''' <summary>
    ''' Holds the information about the cycle ,product-window for the drilldown lines.
    ''' </summary>
    Public DOLocation As String
    ''' <summary>
    ''' Flag whether the line represents the first cycle of the row
    ''' </summary>
    Public RowFirstUnit As Boolean
    ''' <summary>
    ''' Flag whether the line represents the last cycle of the row
    ''' </summary>
    Public RowLastUnit As Boolean
    ''' <summary>
    ''' Flag whether the line represents the first daylight opening in the cycle of the row
    ''' </summary>
    Public RowFirstDO As Boolean
    ''' <summary>
    ''' Flag whether the line represents the last daylight opening in the cycle of the row
    ''' </summary>
    Public RowLastDO As Boolean

End Structure

#End Region

#Region " AutoCAD Graphic Code"

''' <summary>
''' Provides options for different offset locations for AutoCAD Graphic code table.
''' </summary>
Public Enum OffsetLocations

    ''' <summary>
    ''' Values are implicit and follow declaration order from Side = 0. Inserting or reordering
    ''' a member shifts every later value and changes the meaning of any number already stored
    ''' for these locations.
    ''' </summary>
    Side
    LSide
    RSide
    Head
    Sill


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

    ''' <summary>
    ''' Distance between two glasses in multipanel.
    ''' </summary>
    DistanceBetweenGlass
    ''' <summary>
    ''' Distance between two left glasses in multipanel.
    ''' </summary>
    DistanceBetweenLeftGlass
    ''' <summary>
    ''' Distance between two right glasses in multipanel.
    ''' </summary>
    DistanceBetweenRightGlass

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

End Enum

#End Region

#Region " Radius Structure "

#Region " Box "

''' <summary>
''' Holds two points located at opposite corners of a rectangle
''' </summary>
Public Structure RadiusBox

    ''' <summary>
    ''' Two opposite corners in no required order; either point may be the first corner.
    ''' </summary>
    Public StartPoint As Point
    Public EndPoint As Point

End Structure

#End Region

#End Region

#Region " Apply Option Groups "

''' <summary>
''' Defines the option groups that are available with each window.
''' </summary>
Public Enum OptionGroups

    Product
    Frame
    Glass
    Sash
    Grilles
    Hardware
    Screen
    Jamb
    IntCasing
    ExtCasing
    Wrapping_Other

End Enum

#End Region

#Region " Setting Structures "

Public Enum KeepGrowOptions

    ''' <summary>
    ''' KeepSize is 0, so the Bay, Bow and Garden option structures default to keeping sizes.
    ''' </summary>
    KeepSize
    GrowSize

End Enum

#End Region

#Region " General Enumerators "

''' <summary>
''' Defines how a mull intersection is filled.
''' </summary>
Public Enum MullIntersectionActions

    ''' <summary>
    ''' NotSpecified is 0 and so is the default Action of a new MullIntersection. None is a
    ''' separate, explicit choice at the end of the list.
    ''' </summary>
    NotSpecified
    FillWithVertical
    FillWithHorizontal
    FillWithShortest
    FillWithLongest
    FillWithThroughMull
    None

End Enum

''' <summary>
''' Defines Shapes of Parts Catlog Item
''' </summary>
Public Enum GeneralShapeTypes

    ''' <summary>
    ''' NotSet is 0, the value of any unassigned field of this type.
    ''' </summary>
    NotSet
    Rectangle
    Polygon
    Radius
    Special

End Enum

''' <summary>
''' Defines the side of a shape that a component segment lies on.
''' </summary>
Public Enum Orientation

    ''' <summary>
    ''' None is 0, the default Orientation of a new CompSegment.
    ''' </summary>
    None
    Sill
    LeftSide
    Head
    RightSide
    LeftStepHead
    RightStepHead
    OctagonHead

End Enum

#End Region


''' <summary>
'''  Holds the important information related to elevation drawing used by parametric module.
''' </summary>
Public Structure BayCalculationOptions
    ''' <summary>
    ''' if Keep is specified then the corresponding value of the parameter no need to be calculate and if Grow is specified then we
    ''' need to calculate its value
    ''' </summary>
    Public KeepGrowStatus As KeepGrowOptions


End Structure
''' <summary>
''' Holds the important information related to Bow elevation drawing used by parametric module.
''' </summary>
Public Structure BowCalculationOptions

    Public KeepGrowStatus As KeepGrowOptions

End Structure
''' <summary>
'''  Holds the important information related to Garden elevation drawing used by parametric module.
''' </summary>
Public Structure GardenWindowCalculationOptions

    Public KeepGrowStatus As KeepGrowOptions

End Structure


#Region " AutoCAD Drawing Code Material Groups "

#Region " MovingMullGlassList Structure "
''' <summary>
''' Segment information of a component used for drawing.
''' </summary>
Public Structure CompSegment
    Public SegList As SegmentList
    Public Seg As ISegment
    Public Orientation As Orientation
    Public LineSeg As LineSegment
    Public RadSeg As RadiusSegment
    Public JoineryStartAngle As Double
    Public JoineryEndAngle As Double
    Public StartCutAngle As Double
    Public EndCutAngle As Double
    Public StartPoint As Point
    Public EndPoint As Point
    Public CompLength As Double
    Public OSRadius As Single
    Public ISRadius As Single
    Public RadiusStartAngle As Double
    Public RadiusEndAngle As Double
    Public RadiusSweepAngle As Double
    Public OAWidth As Single
    Public OAHeight As Single
    Public RadiusBox As RadiusBox
End Structure
#End Region

#Region " Settings Structure "
''' <summary>
''' Structure hold the settings material information necessary to draw a particular glpyh type and location on a elevation..
''' </summary>
Public Structure CompSettings
    Public SillO As Single
    Public SideO As Single
    Public LeftSideO As Single
    Public RightSideO As Single
    Public HeadO As Single
    Public SillT As Single
    Public SideT As Single
    Public LeftSideT As Single
    Public RightSideT As Single
    Public HeadT As Single
    ''' <summary>
    ''' Type of construction type .
    ''' </summary>
    Public RectSill As ConstructionType
    Public RectHead As ConstructionType

    Public PolyPointHead As ConstructionType
    Public PolyPointSill As ConstructionType
    Public PolyTrapSSide As ConstructionType
    Public PolyTrapTSide As ConstructionType
    Public PolyClipHead As ConstructionType
    Public PolyParaSill As ConstructionType
    Public PolyParaHead As ConstructionType

    Public RadSill As ConstructionType
    Public RadEyeSill As ConstructionType
    Public RadQEyeTSide As ConstructionType
    Public RadExtEyeSide As ConstructionType
    Public RadGothicHead As ConstructionType
End Structure

#End Region

#End Region

#Region " Mating Generation "

''' <summary>
''' Reason of BoM as apricing source
''' </summary>
Public Enum ReasonsForBOMGeneration
    ''' <summary>
    ''' BOM is 0 and therefore the default reason.
    ''' </summary>
    BOM
    Pricing
End Enum

#End Region

#Region "GlassCode : Glazing type structure "

''' <summary>
''' type of construction types in glas
''' </summary>
Public Enum ConstructionType
    ''' <summary>
    ''' Miter is 0, so every ConstructionType field of a new CompSettings means Miter until it
    ''' is set.
    ''' </summary>
    Miter = 0
    LapSillThrough = 1
    LapHeadThrough = 2
    LapSideThrough = 3

End Enum

#End Region

#Region " GardenWindow Grille Corner "
''' <summary>
''' Options for grille pattern standard product parameters
''' </summary>
Public Enum GrillePatternStandardProperties

    ''' <summary>
    ''' Members run from 0 to 3 in declaration order, so new members belong at the end wherever
    ''' these numbers are stored.
    ''' </summary>
    NumberWide
    NumberHigh
    RadiusBarCount
    SpokeBarCount


End Enum
#End Region
