Imports System.Math

Partial Public Class GP13
    Inherits clsGrillePattern

#Region "GP13 Data Types"

    Public Enum BringThroughOptions
        MustMatch = 0
        HorizontalVaries = 1
        VerticalVaries = 2
    End Enum
    Public Enum CSOrientation
        None = 0
        Sill = 1
        LeftSide = 2
        Head = 3
        RightSide = 4
        LeftStepHead = 5
        RightStepHead = 6
        OctagonHead = 7
    End Enum
    ''' <summary>
    ''' SelectperBar is valued 3, after the combined VerticalAndHorizontal setting.
    ''' </summary>
    Public Enum CheckRailSetups
        Vertical = 0
        Horizontal = 1
        VerticalAndHorizontal = 2
        SelectperBar = 3
    End Enum
    ''' <summary>
    ''' Copying this structure copies the references in SegList, Seg, LineSeg and RadSeg. Both
    ''' copies then share those segment objects, while the angles, points and sizes are copied
    ''' by value.
    ''' </summary>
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
    Public Enum ConstructionType
        Miter = 0
        LapSillThrough = 1
        LapHeadThrough = 2
        LapSideThrough = 3
    End Enum
    Public Enum CustomSpecifyDirections
        LeftToRight_BottomToTop_Only = 0
        LeftToRight_TopToBottom_Only = 1
        All = 2
    End Enum
    ''' <summary>
    ''' Daylight_Opening is the 0 default for DivisionStartPoint and CopingStartPoint when they
    ''' are not set.
    ''' </summary>
    Public Enum DivisionStartPointEnum
        Daylight_Opening = 0
        Glass = 1
    End Enum
    ''' <summary>
    ''' Do not know what do to with this... seems to have gone the way of the dodo
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DivisionType
        Equal_Daylights = 0
        Equal_CenterLines = 1
    End Enum
    Public Enum InternalStartPointEnum
        Glass = 0
        ''' <summary>
        ''' The values differ from DivisionStartPointEnum, where Daylight_Opening is 0 and Glass
        ''' is 1, so the two enums cannot be converted into each other by casting.
        ''' </summary>
        Daylight_Opening = 5 'numbers reflect shifts in the GBIndex to allow for exterior
    End Enum
    ''' <summary>
    ''' This is a value type, so a CompSegment holds its own start and end points rather than
    ''' sharing them.
    ''' </summary>
    Public Structure RadiusBox
        Public StartPoint As Point
        Public EndPoint As Point
    End Structure
    ''' <summary>
    ''' NoRound is 2. The 0 default of a new JoineryInfo is RoundAllValues, so rounding applies
    ''' unless CustomSpecifyRounding is set.
    ''' </summary>
    Public Enum RoundEnum
        RoundAllValues = 0
        OnlyRoundUnchangedValues = 1
        NoRound = 2
    End Enum
    ''' <summary>
    ''' The 0 default, Daylight_Opening, is what an unset WideHighReference field holds.
    ''' </summary>
    Public Enum WideHighReference
        Daylight_Opening = 0
        Number_Of_Bars = 1
    End Enum
    ''' <summary>
    ''' Dim inside a Structure declares public fields, the same as Public.
    ''' </summary>
    Public Structure baseGrilleStructure
        Dim DrawGrilleBars As Boolean
        Dim BarThickness As Single 'splitbar
        Dim CheckRailBarThickness As Single
        Dim DrawToCutLength As Boolean
        Dim CopingOffset As Single
        Dim CopingOffsetSide As Single
        Dim CopingOffsetSill As Single
        Dim CopingOffsetHead As Single
        Dim CopingStartPoint As DivisionStartPointEnum
        Dim Glass As Glass
        Dim GBList As GrilleBarList
        Dim SurroundSettings As SurroundSettings
    End Structure
    Public Structure SurroundSettings
        Dim HasSurround As Boolean
        Dim SurroundSillOffsetfromDLO As Single
        Dim SurroundSideOffsetfromDLO As Single
        Dim SurroundHeadOffsetfromDLO As Single
        Dim SurroundSillWidth As Single
        Dim SurroundSideWidth As Single
        Dim SurroundHeadWidth As Single
    End Structure
    Public Structure TDLSettingsStructure
        Dim HasTDLGlass As Boolean
        Dim TDLGlassOffsetfromGlass As Single
        Dim TDLGlassOffsetfromCLGrille As Single
    End Structure
    ''' <summary>
    ''' ExteriorGrilles, InteriorGrilles and InternalGrilles each carry their own
    ''' SurroundSettings, separate from the SurroundSettings field below. Setting one does not
    ''' set the others.
    ''' </summary>
    Public Structure JoineryInfo
        Public EyebrowMultiplier As Single
        Public InternalBarThickness As Single
        Public InternalDrawn2InsideSpacer As Boolean
        Public InternalInsideSpacerOffset As Single
        ''' <summary>
        ''' Indicates what the offset from an InsideSpacer Starts from, if not set then start from Grille
        ''' </summary>
        ''' <remarks></remarks>
        Public InternalSpacerOffsetPoint As InternalStartPointEnum
        '''Grouping Vars for glass into Interior/Exterior
        Public ExteriorGrilles As baseGrilleStructure
        Public InteriorGrilles As baseGrilleStructure
        Public InternalGrilles As baseGrilleStructure
        Public CheckrailThickness As Single
        Public CheckrailSetup As CheckRailSetups
        Public HasCheckrail As Boolean
        ''' <summary>
        ''' Bar Cutdown applied to Grille for a "CheckRail Free" Grille
        ''' </summary>
        ''' <remarks></remarks>
        Public InternalBarThickness_Checkrail As Single
        Public LowerRectangleMinimumDLOLegHeight As Single 'minimum legheight to place a lower rectangle
        'springline grilles
        Public SpringlineBarOffset As Single
        Public DivisionType As DivisionType ' How to divide the distance between bars
        Public DivisionStartPoint As DivisionStartPointEnum
        Public CustomSpecifyValid As Boolean
        Public CustomSpecifyDirectionApplicable As CustomSpecifyDirections
        Public LightSpeedHeightOffset As Single
        Public LightSpeedWidthOffset As Single
        Public WideHighReference As WideHighReference
        Public SurroundSettings As SurroundSettings 'this gets derived directly from the window but in ApplyJoinery it is used a lot
        Public LowerRectangleYes_NoValid As Boolean
        Public PhantomSpringlineBarValid As Boolean 'this decides to treat the window as though it was a store with a lower rectangle, regardless of a sill existing
        Public UnlockLowerPattern As Boolean
        Public Door As Boolean
        Public ReorderGlass As Boolean
        Public GothicRadius As Single   ' Ideally this needs to be scaled in proportion to Dlo Height between max and min allowable radii.
        Public GothicYStart As Single   ' Offset of radius Y start Point from MinBendAreaHeightFromSpringline (ie Dlo Y Max).
        Public GothicYOffset As Single
        Public GothicNoCross As Boolean ' P2MS-3044 if true doesn't set offset bars to "Center Vertical Bar" when in Moved state.
        Public GothicHeadOffset As Single  'The loss of head height dlo caused by divisions in butterflies or the like in head sections.
        Public GothicStemThickness As Single    ' Cross between radii in the vertical section
        Public GothicStartstep As Single
        Public GothicEndStep As Single
        Public GothicStepDistance As Single
        Public GothicStepIncrement As Single
        Public CornerGothicValid As Boolean
        Public CornerGothicOffset As Single
        Public TESTINGCustomSpecify As Boolean
        'Vert through to Springline Bar
        Public VertToSpringline As Boolean
        Public BringThroughOption As BringThroughOptions
        'must look at all edges here, this is a problem item, note exceptions
        ' if divided into equal DLO's across the entire width the horizontal bars creep
        ' a little bit off of what appears to be the designer intent!
        Public MatchTopEdgeDLO As Boolean
        Public MatchDLOOffset As Single
        Public CustomSpecifyRounding As RoundEnum
        Public RoundBarXLocationsfromGlass As Boolean
        Public RoundBarYLocationsfromGlass As Boolean
        Public RoundBarLocationsTolerance As Single
        Public MinDistanceToRadius As Single
        Public RectangleAppliedAsSunburst As Boolean
        Public GothicDivisionRatio As Single
        Public TDLSettings As TDLSettingsStructure
    End Structure

#End Region

#Region "Had to be removed from the nested locations in ApplyJoinery to Compile."

    Private Function GetJoineryType(oGlass As Glass) As JoineryInfo
        Dim BarThickness As Single
        Dim GothicRadiusPointOffset As Single
        Dim WindowType As WindowTypes = window.WindowType
        ' A missing dimension leaves the offset at 0. The Nothing check comes before reading
        ' Value.
        If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
            GothicRadiusPointOffset = window.Dimensions("Frame Radius Point Offset").Value
        End If
        BarThickness = Grilleapp.BarThickness
        ' This local hides the class field of the same name, so the field is not touched here.
        Dim JoineryI As New JoineryInfo 'Create a new instance of the joinery structure.
        ' This is the only field set. Every other field keeps its default: zero, False,
        ' Nothing, or the enum member valued 0 (for example Equal_Daylights, Daylight_Opening,
        ' RoundAllValues, MustMatch).
        JoineryI.LowerRectangleYes_NoValid = True
        Return JoineryI
    End Function

    Private Function SetGothicStandards(oGlass As Glass, ByRef NumWide As Integer, ByRef NumHigh As Integer) As Boolean
        'Used in combination with THE EXCEL FILE of grille standards
        If Not IsNothing(LibraryObject) Then
            ' The position of oGlass in the glass list is passed, not the glass itself.
            ' IndexOf gives -1 when oGlass is not in the list. The library result is converted
            ' to Boolean on return.
            Return LibraryObject.RunFunction("GetGrillePatternStandardNum", New Object() {Me,
                CType(glass, ArrayList).IndexOf(oGlass)})
        End If
    End Function

    Private Sub ValidateGAIandGlass()

    End Sub

    Private Sub SetCompanyDefaults(oGlass As Glass)

    End Sub

    Private Function CustomReorderGlass(window As Window, ByVal CurrentGlassOrder As GlassList)
    End Function

    Private Function CustomizePreviousBars(ByVal oglass As Glass, window As Window, DefaultPrevGBs As GrilleBarList, JoineryI As JoineryInfo)

    End Function
#End Region

End Class
