' Declares the data shapes used when computing joined grille patterns: per-segment geometry and
' cut angles, surround offsets, per-joint construction choices, and joinery options, plus the
' enums that select among them. GetJoineryType fills a JoineryInfo with fixed division and
' standard choices and with distances read from Grilleapp. Because these are structures, each
' assignment or return hands over an independent copy, so changing one copy does not affect
' another.
Imports WeltaRia.LiteLibrary.LiteGrilleApplication
Imports WeltaRia.Geometry
Imports WeltaRia.Lists
Imports WeltaRia.LiteLibrary

Partial Public Class GP3 : Inherits clsGrillePattern

#Region "Structures for Join Info"
    'Segment Structure used in Joined Pattern Class
    Public Structure CompSegment
        Public SegList As SegmentList
        Public Seg As ISegment
        Public Orientation As CSOrientation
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
        Public OAStartX As Single
        Public OAStartY As Single
        Public RadiusBox As RadiusBox
    End Structure
    ''' <summary>
    ''' The members take implicit values in declaration order: None is 0, Sill is 1, and so on up to
    ''' OctagonHead at 7. A CompSegment whose Orientation is never set therefore reads as None.
    ''' </summary>
    Public Enum CSOrientation As Integer
        None
        Sill
        LeftSide
        Head
        RightSide
        LeftStepHead
        RightStepHead
        OctagonHead
    End Enum
    ''' <summary>
    ''' The sill, side and head each get their own offset from the daylight opening and their own
    ''' width, so the surround can be uneven around the opening.
    ''' </summary>
    Public Structure SurroundSettings
        Public HasSurround As Boolean
        Public SurroundSillOffsetfromDLO As Single
        Public SurroundSideOffsetfromDLO As Single
        Public SurroundHeadOffsetfromDLO As Single
        Public SurroundSillWidth As Single
        Public SurroundSideWidth As Single
        Public SurroundHeadWidth As Single
    End Structure
    'Used for computation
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
        ''' Each corner or joint kind has its own ConstructionType field. Any field not assigned
        ''' stays at 0, which is Miter.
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
    Public Structure JoineryInfo
        Public InternalBarThickness As Single
        Public InternalDrawn2InsideSpacer As Boolean
        Public InternalInsideSpacerOffset As Single
        Public InternalSpacerOffsetPoint As InternalStartPointEnum
        Public MinDaylightOpening As Single
        Public MinCenterVerticalDLO As Single
        Public MinCenterHorizontalDLO As Single
        Public StandardType As StandardOptions
        Public PerimeterValid As Boolean
        Public DivisionEndPoint As DivisionType
        Public DivisionStartPoint As DivisionStartPointEnum
        Public LightSpeedHeightOffset As Single
        Public LightSpeedWidthOffset As Single
        Public SurroundSettings As SurroundSettings
        Public ReorderGlass As Boolean
    End Structure
    ''' <summary>
    ''' Miter is 0, so it is the default for every ConstructionType field in a new CompSettings.
    ''' </summary>
    Public Enum ConstructionType As Integer
        Miter
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum
    ''' <summary>
    ''' The values are explicit and not contiguous (0 and 5). An integer converted to this enum must
    ''' be one of those two values to match a named member.
    ''' </summary>
    Public Enum InternalStartPointEnum As Integer
        Based_From_Glass = 0
        Based_From_DaylightOpening = 5
    End Enum
    Public Enum DivisionType As Integer
        DaylightOpening = 0
        CenterLine = 1
    End Enum
    ''' <summary>
    ''' Based_From_Glass is 1 here but 0 in InternalStartPointEnum. Converting one enum to the other
    ''' by its integer value would therefore change its meaning.
    ''' </summary>
    Public Enum DivisionStartPointEnum As Integer
        Based_From_DaylightOpening = 0
        Based_From_Glass = 1
        Based_From_OS_Frame = 3
    End Enum
    Public Enum StandardOptions As Integer
        Prairie = 0
        Perimeter
    End Enum
    Public Structure RadiusBox
        Public StartPoint As Point
        Public EndPoint As Point
    End Structure
#End Region	 'Structures

#Region "Validate"
    Private Sub ValidateGAIandGlass(ByRef Valid() As Boolean)
    End Sub

    ''' <summary>
    ''' Joinery starts zeroed because it is a structure. Fields not set below keep those defaults:
    ''' the spacer flag, spacer offset, both center DLO minimums, ReorderGlass and the nested
    ''' SurroundSettings are all 0 or False. InternalSpacerOffsetPoint reads as Based_From_Glass.
    ''' </summary>
    Private Function GetJoineryType() As JoineryInfo
        Dim Joinery As JoineryInfo
        With Joinery
            ' The Grilleapp values are copied when this method is called. Later changes to
            ' Grilleapp do not reach a JoineryInfo that has already been returned.
            .LightSpeedHeightOffset = Grilleapp.LightSpeedOffsetHead
            .LightSpeedWidthOffset = Grilleapp.LightSpeedOffsetSide
            .DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass
            .DivisionEndPoint = DivisionType.CenterLine
            .PerimeterValid = False
            .StandardType = StandardOptions.Prairie
            .MinDaylightOpening = Grilleapp.MinDistance
            .InternalBarThickness = -1
        End With
        Return Joinery
    End Function
#End Region
End Class
