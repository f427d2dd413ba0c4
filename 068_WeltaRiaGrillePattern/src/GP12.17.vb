' Declares the enumerations and structures that describe how a grille pattern is divided, joined
' and offset within a glass or daylight opening, inside a partial class built on clsGrillePattern.
' JoineryInfo gathers one choice from most of these enumerations, plus numeric offsets and nested
' settings structures, into a single value. CompSegment describes one frame component segment with
' its angles, points and radius data. Because these are Structures, assigning one or passing it
' ByVal copies every field, including nested structures, so edits to a copy never reach the
' original. Several enumerations assign explicit, non-contiguous numbers, so a stored number only
' has meaning against its own enum.
Imports ZALDETIA.Classes
Imports ZALDETIA.Windows
Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary
Partial Public Class GP12
    Inherits clsGrillePattern

#Region "DECLARATIONS FOR GP12 - TRIANGLE - also set Renaissance Standards"

#End Region

    ''' <summary>
    ''' PatternConfig is Optional ByRef, so a caller that omits it gets a temporary set to Standard,
    ''' and any value written to it inside is lost; only a caller passing its own variable sees a
    ''' change.
    ''' </summary>
    Private Function SetRenaissanceStandards(ByVal oGlass As Glass, ByRef NumWide As Integer, ByRef NumHigh As Integer, ByRef NumRadius As Integer, ByRef NumSpokes As Integer, Optional ByRef PatternConfig As PatternConfiguration = PatternConfiguration.Standard) As Boolean

    End Function

    Private Sub ValidateGAIandGlass(ByRef Valid() As Boolean)

    End Sub

    Private Sub SetCompanyDefaults(ByVal oGlass As Glass)

    End Sub

    Private Function CustomReorderGlass(ByVal window As Window, ByVal CurrentGlassOrder As GlassList)

    End Function

    Private Function CustomizePreviousBars(ByVal oglass As Glass, ByVal window As Window, ByVal DefaultPrevGBs As GrilleBarList, ByVal JoineryI As JoineryInfo)

    End Function

    ''' <summary>
    ''' Holds values 0 and 1. JoineryInfo.MultipleRadiusDivisionType stores it, next to
    ''' MultipleRadiusStemWidth.
    ''' </summary>
    Public Enum AdditionalRadiusDivisionType
        ParallelHead
        EqualDivision
    End Enum

    Public Enum HorizontalDivisionType
        EqualDivisionfromCenter
        EqualDivisionfromSide
        EqualDivisionfromCenterofSpoke
    End Enum

    ''' <summary>
    ''' The values are explicit (0, 2, 3), so the number 1 names no member, and a stored 3 means
    ''' Arrayed_To_Center, not the fourth entry.
    ''' </summary>
    Public Enum SpokeJoinery
        StandardSpoke = 0
        Array = 2
        Arrayed_To_Center = 3
    End Enum

    Public Enum RadiusDivisionType
        EqualDivisionfromCenter
        RadiusSpecified
        FollowVertDaylightOpening
        EqualDivisionfromCenter_1stLightHalfHeight
    End Enum

    Public Enum WideHighReference
        Daylight_Opening
        Number_Of_Bars
    End Enum

    Public Enum HorizontalDivisionReference
        NumberHigh_At_Center
        NumberHigh_At_Side
        NumberHighByRectangle
    End Enum

    Public Enum CornerSpokeIntersectionType
        Centered
        AboveCorner
        BelowCorner
    End Enum

    ''' <summary>
    ''' OverrideFlankerPA is implicitly 0 and DropRadius is 5, so a fresh
    ''' JoineryInfo.FlankerSpokeValidationBehavior reads as OverrideFlankerPA.
    ''' </summary>
    Public Enum TriCornerAboveCornerBehavior
        OverrideFlankerPA
        DropRadius = 5
    End Enum

    ''' <summary>
    ''' Numbering starts at 1 and skips 2, so the default 0 held by a new JoineryInfo.TriCornerType
    ''' matches no member until one is assigned.
    ''' </summary>
    Public Enum TriCornerConstruction
        Tri_Corner = 1
        HeadSideMitered_SpokeLappedToSide = 3
        HeadSideMitered_SpokeLappedToHead = 4
        HeadSideMitered_SpokeMiteredToCenter = 5
        SideSpokeMitered_HeadLappedToSpoke = 6
    End Enum

    ''' <summary>
    ''' Only 0 and 2 are named, so a default SpokeAngleType field is EqualArchLengthsFromCorner.
    ''' </summary>
    Public Enum SpokeAngleType
        EqualArchLengthsFromCorner = 0
        EqualArchLengths = 2
    End Enum

    ''' <summary>
    ''' Glass is 0, so a new JoineryInfo.InternalSpacerOffsetPoint starts as Glass, and
    ''' Daylight_Opening (5) has to be assigned explicitly.
    ''' </summary>
    Public Enum InternalStartPointEnum
        'ISBarStartPoint required to be DO for functionality
        Glass
        Daylight_Opening = 5
    End Enum

    Public Enum BringThroughOptions
        MustMatch
        HorizontalVaries
        VerticalVaries
    End Enum

    Public Enum SpokeDefaultOptions
        MatchNumberWide
        Always3forLadder_Border
    End Enum

    ''' <summary>
    ''' None is 0, so a default CompSegment carries no orientation until one is set.
    ''' </summary>
    Public Enum CSOrientation
        None
        Sill
        LeftSide
        Head
        RightSide
        LeftStepHead
        RightStepHead
        OctagonHead
    End Enum

    Public Enum ConstructionType
        Miter
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum

    ''' <summary>
    ''' Used by JoineryInfo.CustomSpecifyRounding, whose default is RoundAllValues (0).
    ''' </summary>
    Public Enum RoundEnum
        RoundAllValues
        OnlyRoundUnchangedValues
        NoRound
    End Enum

    ''' <summary>
    ''' The explicit values 0 and 5 are the numbers stored in JoineryInfo.VerticalAlignment.
    ''' </summary>
    Public Enum VerticalAlignmentOptions
        Standard_True_Alignment = 0
        Adjusted_Alignment_For_Non_Symmetrical_Alignment = 5
    End Enum

#Region "Structures"
    ''' <summary>
    ''' Holds both the generic ISegment and the typed LineSeg and RadSeg. Radii and overall box
    ''' values are Single while angles and CompLength are Double, so storing a Double result in a
    ''' Single field narrows it to about seven significant digits.
    ''' </summary>
    Public Structure CompSegment
        Public SegList As SegmentList
        Public Seg As ISegment
        Public Orientation As CSOrientation
        Public LineSeg As LineSegment
        Public RadSeg As RadiusSegment
        '*Angles -> radians
        'standard structure
        Public JoineryStartAngle As Double
        Public JoineryEndAngle As Double
        Public StartCutAngle As Double
        Public EndCutAngle As Double
        'start and end point pairing automatic...use JoineryEndPoint if possible
        Public StartPoint As Point
        Public EndPoint As Point
        Public CompLength As Double
        'radius specific data
        Public OSRadius As Single
        Public ISRadius As Single
        Public RadiusStartAngle As Double
        Public RadiusEndAngle As Double
        Public RadiusSweepAngle As Double 'differs from end-Start
        Public OAWidth As Single
        Public OAHeight As Single
        Public OAStartX As Single
        Public OAStartY As Single
        Public RadiusBox As RadiusBox
    End Structure

    ''' <summary>
    ''' Holds a start and end point pair, kept in CompSegment.RadiusBox.
    ''' </summary>
    Public Structure RadiusBox
        Public StartPoint As Point
        Public EndPoint As Point
    End Structure

    ''' <summary>
    ''' A new JoineryInfo has every number at 0 and every Boolean False. For example, DivisionType
    ''' reads Equal_Daylights, DivisionStartPoint reads Daylight_Opening, PatternConfig reads
    ''' Standard and SpokeJoinery reads StandardSpoke, while TriCornerType holds an unnamed 0.
    ''' </summary>
    Public Structure JoineryInfo

        Public DivisionType As DivisionType
        Public DivisionStartPoint As DivisionStartPointEnum
        Public PatternConfig As PatternConfiguration
        Public HorizontalDivisionType As HorizontalDivisionType
        Public RadiusDivisionType As RadiusDivisionType
        Public MultipleRadiusDivisionType As AdditionalRadiusDivisionType
        Public MultipleRadiusStemWidth As Single
        Public HorizontalDivisionReference As HorizontalDivisionReference
        Public SpokeAngleType As SpokeAngleType
        Public SpecifySpokeAngle As Boolean
        Public SpecifyMinSpokeAngle As Single
        Public SpecifyMaxSpokeAngle As Single
        Public SpecifySpokeAngleBelowCorner As Boolean
        Public SpokeJoinery As SpokeJoinery
        Public FlankerSpokeValidationBehavior As TriCornerAboveCornerBehavior
        Public MinimumFlankerVertical As Single
        'haunch and spoke joinery types
        Public MinimumSpokeAngle As Single
        Public MinimumFlankerVertical_fromHorizontalNotch As Single
        Public MaxNumberOfRadiusBars As Integer
        Public RadiusSpecifiedValue As Single
        Public CornerSpokeIntersection As CornerSpokeIntersectionType
        Public TriCornerType As TriCornerConstruction
        Public InternalBarThickness As Single
        Public InternalDrawn2InsideSpacer As Boolean
        Public InternalInsideSpacerOffset As Single
        Public InternalSpacerOffsetPoint As InternalStartPointEnum
        ''' <summary>
        ''' Exterior and interior grilles are separate baseGrilleStructure values, so each keeps its
        ''' own thickness, coping offsets, glass and bar list, and both are copied along with
        ''' JoineryInfo.
        ''' </summary>
        Public ExteriorGrilles As baseGrilleStructure
        Public InteriorGrilles As baseGrilleStructure
        Public LightSpeedHeightOffset As Single
        Public LightSpeedWidthOffset As Single
        Public WideHighReference As WideHighReference
        Public SurroundSettings As SurroundSettings
        Public CenterVerticalContinuous As Boolean
        Public CustomSpecifyValid As Boolean
        Public CustomSpecifyRounding As RoundEnum
        Public CustomSpecifyDirectionApplicable As CustomSpecifyDirections
        Public RoundBarXLocationsfromGlass As Boolean
        Public RoundBarYLocationsfromGlass As Boolean
        ''' <summary>
        ''' This tolerance is stored alongside the two flags above, which choose rounding of bar X
        ''' and Y locations taken from the glass.
        ''' </summary>
        Public RoundBarLocationsTolerance As Single
        Public ReorderGlass As Boolean
        Public UnlockLowerPattern As Boolean
        Public TwoWideVisible As Boolean
        Public Patterntype As PatternType
        Public BorderValid As Boolean
        Public BorderSize As Single
        Public SplitHubValid As Boolean
        Public ClosedHubValid As Boolean
        Public TopHorizontalLadderValid As Boolean
        Public SolidHubSettings As SolidHubSettings
        '***id 1545
        Public LockMultiDLODivisionType As Boolean
        '***
        '***id 362
        Public BringThroughOption As BringThroughOptions
        Public MatchTopEdgeDLO As Boolean
        Public MatchDLOOffset As Single
        Public VerticalAlignment As VerticalAlignmentOptions
        Public SpokeDefaulting As SpokeDefaultOptions
        '***
        '***id 1549
        Public TESTINGCustomSpecify As Boolean
        Public TDLSettings As TDLSettingsStructure
        '***
    End Structure
    Public Enum CustomSpecifyDirections
        LeftToRight_BottomToTop_Only
        LeftToRight_TopToBottom_Only
        All
    End Enum
    ''' <summary>
    ''' Has one general CopingOffset plus separate side, sill and head offsets, and a
    ''' CopingStartPoint measured from either the daylight opening or the glass.
    ''' </summary>
    Public Structure baseGrilleStructure
        Public DrawGrilleBars As Boolean
        Public BarThickness As Single
        Public DrawToCutLength As Boolean
        Public CopingOffset As Single
        Public CopingOffsetSide As Single
        Public CopingOffsetSill As Single
        Public CopingOffsetHead As Single
        Public CopingStartPoint As DivisionStartPointEnum
        Public Glass As Glass
        Public GBList As GrilleBarList
    End Structure

    ''' <summary>
    ''' Holds per-edge Single values in two suffixed groups (O and T) for sill, side, left side,
    ''' right side and head, then one ConstructionType per named shape edge. Each of those defaults
    ''' to Miter (0).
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

    ''' <summary>
    ''' This is nested in JoineryInfo, so SolidHubValid defaults to False, and a copy of JoineryInfo
    ''' carries its own hub offsets and radius.
    ''' </summary>
    Public Structure SolidHubSettings
        Public SolidHubValid As Boolean
        Public SolidHubOffsetFromDO As Single
        Public SolidHubXOffsetFromDO As Single
        Public SolidHubRadius As Single
        Public SolidHubEqualDO As Boolean
    End Structure

    ''' <summary>
    ''' Holds offsets from the daylight opening and widths for sill, side and head, used with
    ''' HasSurround.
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

    ''' <summary>
    ''' Holds TDL glass offsets measured from the glass and from the grille centre line, used with
    ''' HasTDLGlass.
    ''' </summary>
    Public Structure TDLSettingsStructure
        Public HasTDLGlass As Boolean
        Public TDLGlassOffsetfromGlass As Single
        Public TDLGlassOffsetfromCLGrille As Single
    End Structure

    ''' <summary>
    ''' The numbering is the reverse of InternalStartPointEnum's: here Glass is 1 and
    ''' Daylight_Opening 0, there Glass is 0 and Daylight_Opening 5. Converting between them by
    ''' number therefore changes meaning, so match them by name.
    ''' </summary>
    Public Enum DivisionStartPointEnum
        Daylight_Opening
        Glass
    End Enum

    Public Enum DivisionType
        Equal_Daylights
        Equal_CenterLines
    End Enum

    ''' <summary>
    ''' Values jump after SolidHub (4) to 10, 15 and 20. Border here is 10 while PatternType.Border
    ''' is 5, so the two cannot be converted by number.
    ''' </summary>
    Public Enum PatternConfiguration
        Standard
        VerticalsEndAtHorizontal
        Ladder
        ClosedHub
        SolidHub
        Border = 10
        TopHorzLadder = 15
        SplitHub = 20
    End Enum

    ''' <summary>
    ''' Normal is 0 and Border is 5. JoineryInfo.Patterntype stores it next to BorderValid and
    ''' BorderSize.
    ''' </summary>
    Public Enum PatternType
        Normal
        Border = 5
    End Enum

#End Region


End Class
