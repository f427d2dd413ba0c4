Option Strict Off
Option Explicit On

Imports WeltaRia.ClassExtensions
Imports WeltaRia.UtilitiesPlus

Partial Public Class GP15
   Inherits clsGrillePattern

#Region " Private Structs & Enumerations "

    Private Structure ComparePoint
        Private m_oPoint1 As Point
        Private m_oPoint2 As Point
        Private m_fDistanceBetweenPoint As Single

        Public Property Point1() As Point
            Get
                Return m_oPoint1
            End Get
            Set(ByVal value As Point)
                m_oPoint1 = value
            End Set
        End Property

        Public Property Point2() As Point
            Get
                Return m_oPoint2
            End Get
            Set(ByVal value As Point)
                m_oPoint2 = value
            End Set
        End Property

        Public Property DistanceBetweenPoints() As Single
            Get
                Return m_fDistanceBetweenPoint
            End Get
            Set(ByVal value As Single)
                m_fDistanceBetweenPoint = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' ScallopThenSpoke is 0, so it is the order any new ScallopBar starts with.
    ''' </summary>
    Enum BarOrder
        SpokeThenScallop = 5
        ScallopThenSpoke = 0
    End Enum

    Enum BringThroughOptions
        MustMatch '0
        HorizontalVaries '1
        VerticalVaries '2
    End Enum

    Enum CSOrientation
        None '0
        Sill '1
        LeftSide
        Head
        RightSide
        LeftStepHead '5
        RightStepHead
        OctagonHead '7
    End Enum

    Enum CheckRailSetups
        Vertical '0
        Horizontal
        VerticalAndHorizontal
        SelectperBar
    End Enum

    Enum ClosedHubTypes
        ClosedHub
        Connector
    End Enum

    Structure CompSegment
        Dim SegList As SegmentList
        Dim Seg As ISegment
        Dim Orientation As CSOrientation
        Dim LineSeg As LineSegment
        Dim RadSeg As RadiusSegment
        Dim JoineryStartAngle As Double
        Dim JoineryEndAngle As Double
        Dim StartCutAngle As Double
        Dim EndCutAngle As Double
        Dim StartPoint As Point
        Dim EndPoint As Point
        Dim CompLength As Double
        Dim OSRadius As Single
        Dim ISRadius As Single
        Dim RadiusStartAngle As Double
        Dim RadiusEndAngle As Double
        Dim RadiusSweepAngle As Double
        Dim OAWidth As Single
        Dim OAHeight As Single
        Dim OAStartX As Single
        Dim OAStartY As Single
        Dim RadiusBox As RadiusBox
    End Structure

    Structure CompSettings
        '0 index settings
        Dim SillO As Single
        Dim SideO As Single
        Dim LeftSideO As Single
        Dim RightSideO As Single
        Dim HeadO As Single

        '1 index settings
        Dim SillT As Single
        Dim SideT As Single
        Dim LeftSideT As Single
        Dim RightSideT As Single
        Dim HeadT As Single

        'Rectangle Construction
        Dim RectSill As ConstructionType
        Dim RectHead As ConstructionType
        'Other Ploy's
        Dim PolyPointHead As ConstructionType
        Dim PolyPointSill As ConstructionType
        Dim PolyTrapSSide As ConstructionType
        Dim PolyTrapTSide As ConstructionType
        Dim PolyClipHead As ConstructionType
        Dim PolyParaSill As ConstructionType
        Dim PolyParaHead As ConstructionType
        'Radius Comp
        Dim RadSill As ConstructionType
        Dim RadEyeSill As ConstructionType
        Dim RadQEyeTSide As ConstructionType
        Dim RadExtEyeSide As ConstructionType
        Dim RadGothicHead As ConstructionType
    End Structure

    Enum ConstructionType
        Miter
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum

    Enum CustomSpecifyDirections
        LeftToRight_BottomToTop_Only
        LeftToRight_TopToBottom_Only
        All
    End Enum

    Enum DivisionStartPointEnum
        Daylight_Opening
        Glass
    End Enum

    Enum DivisionType
        Equal_Daylights
        Equal_CenterLines
    End Enum

    Enum EllipticalCalculationOptions
        FollowMinorRadCenterYonSprLine
        Standard
        RotatedPlyCurve
        Proportion_from_Frame
    End Enum

    Enum HubType
        None
        OpenHub
        SplitHub
        SolidHub
        SplitHubWithSolidHub
        SmallOpenHub
    End Enum

    ''' <summary>
    ''' Same member names as DivisionStartPointEnum but different numbers: Glass is 0 here and 1
    ''' there, and Daylight_Opening is 5 here and 0 there. Converting between the two by numeric
    ''' value does not keep the meaning.
    ''' </summary>
    Enum InternalStartPointEnum
        Glass
        Daylight_Opening = 5
    End Enum

    ''' <summary>
    ''' JoineryInfo is a value type, so assigning or returning it copies every field. The arrays
    ''' StaticSpokeAngles, StaticOvalBars and HubWidthSpecifyValues are still shared between copies.
    ''' </summary>
    Structure JoineryInfo
        Dim ScallopJoinery As ScallopBar      'what joinery will the scallop hav to spoke (overlap), side rail, radius? etc
        Dim PatternTypeInfo As PatternType
        Dim AlternatingSpokesValid As Boolean  'should standard spokes alternate
        Dim CenterVerticalContinuous As Boolean
        Dim ScallopConfigValid As Boolean
        Dim PrairieConfig As PrairieSetup
        Dim SPO As Single
        Dim SPOx As Single
        Dim APO As Single
        Dim APOx As Single
        Dim Radius_Center_Point_Offset As Single                    'gives the upper rectangle a raised(even if only half the height) appearance
        Dim Radius_Center_Point_Offset_Y As Single
        Dim Arrayed_From_Inside_Hub_DLO_Offset As Single
        Dim SpokeJoinery As SpokeJoinery
        Dim SpokeJoineryStemWidth As Single
        Dim SpokeAngleType As SpokeAngleType
        Dim OvalSpokes As OvalSpokeOrientation
        Dim DoNotDrawSpokes As Boolean                    'use void answer to set this flag, Grill Pattern has to use it
        Dim NoSpokesValid As Boolean                     'no normal spokesare drawn no matter how many there are,
        ' also prob not all spokes be used for the company grille, just stub spokes or none
        Dim StaticSpokeAngles() As Double
        Dim OpenHub2Valid As Boolean
        Dim MinorRadCenterYonSprLine As Boolean
        Dim EllipticalCalculationMethod As EllipticalCalculationOptions
        Dim EllipticalCalculation_Proportion_Offset As Single
        Dim SmallOpenHubRadius As Single
        Dim SolidhubSettings As SolidHubSettings
        Dim InternalBarThickness As Single   ' all bars (internal & prev grilles)
        Dim InternalDrawn2InsideSpacer As Boolean
        Dim InternalInsideSpacerOffset As Single
        Dim InternalSpacerOffsetPoint As InternalStartPointEnum
        Dim ExteriorGrilles As baseGrilleStructure
        Dim InteriorGrilles As baseGrilleStructure
        Dim InternalGrilles As baseGrilleStructure
        Dim TreatOpenHubAsSplit As Boolean
        Dim SpringlineBarOffset As Single
        Dim VertToSpringline As Boolean
        Dim LadderSpringline As Boolean
        Dim SprLineTypesVisible As Boolean
        Dim EyebrowRadiusDivisionType As RadiusDivisionType
        Dim EyebrowMultiplier As Single
        Dim EllipseMultiplier As Single
        Dim MinEyebrowRadiusRise As Single
        Dim EllipticalBarValid As Boolean   'Did as flag so when calling in GP had the answer to this question for spokes
        Dim UseStaticOvalBars As Boolean
        Dim UseStaticOvalSolidHubs As Boolean
        Dim StaticOvalBarOrientation As staticOvalOrientation
        Dim StaticOvalBars() As StaticOvalBars
        Dim DivisionType As DivisionType
        Dim DivisionStartPoint As DivisionStartPointEnum
        Dim LightSpeedHeightOffset As Single        'allows for dropping of centerline bars a certain distance
        Dim LightSpeedWidthOffset As Single
        Dim ClosedHubType As ClosedHubTypes
        Dim WideHighReference As WideHighReference
        Dim SurroundSettings As SurroundSettings
        Dim CustomSpecifyValid As Boolean
        Dim CustomSpecifyRounding As RoundEnum
        Dim TESTINGCustomSpecify As Boolean
        Dim AlwaysUseCustomSpecify As Boolean           'DO Values round to nearest nth options IE .001 .25 .5 or .0625
        Dim CustomSpecifyDirectionApplicable As CustomSpecifyDirections
        Dim SpecifyHubWidth As SpecifyHubOptions   'Specify Hub BEFORE Division Referencing Width or Number of Bars
        Dim HubWidthSpecifyValues() As Single  'Not used at this time
        Dim LockMultiDLODivisionType As Boolean  'if question multiglass override exists Don't before any chg it, just look at it
        Dim LowerRectangleYes_NoValid As Boolean
        Dim LowerRectangleMinimumDLOLegHeight As Single
        Dim UnlockLowerPattern As Boolean     'allows any pattern to be picked for the lower pattern??
        Dim Door As Boolean                   'Door style application (for lower leg flatter, these should be picked fr run settings)
        Dim ReorderGlass As Boolean           'should you allow Grille Pattern to reorder glass, ? Not sure i'm doin this now
        Dim BringThroughOption As BringThroughOptions
        Dim MatchTopEdgeDLO As Boolean           'Top Edge in DLO matches Top edge bars in other pieces
        Dim MatchDLOOffset As Single
        Dim MatchTopEdgeDLO_ApplyUpperLitesRounding As MatchTopEdgeDLO_ApplyUpperLitesRoundingEnum
        Dim VerticalAlignment As VerticalAlignmentOptions
        Dim EllipseRotatedPlycurve As Boolean
        Dim EllipseAsEyebrowSpokeAngle As Boolean
        Dim EllipseCenterYDropDistance As Single
        Dim RoundBarXLocationsfromGlass As Boolean 'now spokes are not going to but this prop that drops to the pattern NOT thru dialog
        Dim RoundBarYLocationsfromGlass As Boolean 'now spokes are not going to but this prop that drops to the pattern NOT thru dialog
        Dim RoundBarLocationsTolerance As Single   'this mainly is for the Rect Lower pattern, if the DLO is mulitpied by the GAI then round your spacers to the nearest 1/8"
        Dim MinimumSpokeAngle As Single            'Probably should have but for now use level of arrayed scal bars question
        Dim QtrRoundSpokeToDO As Boolean           'This i'm not going to put the rounding to the DO into affecr as an Answer Value
        Dim SillSupport As Boolean                'For prairie, the top edge of the top most sill pc in the column will round down and
        Dim NumberOfHubDivisions As Integer
        Dim TDLSettings As TDLSettingsStructure
        Dim RectangleAppliedasSunburst As Boolean
        Dim RectangleAppliedasSunburst_OutSideRadiusDrop As Single
        Dim RectangleAppliedasSunburst_OutsideRadiusOffset_at_Side As Single
        Dim CheckrailThickness As Single
        Dim CheckrailSetup As CheckRailSetups
        Dim HasCheckrail As Boolean
        Dim InternalBarThickness_Checkrail As Single
    End Structure

    Enum MatchTopEdgeDLO_ApplyUpperLitesRoundingEnum
        Standard_RoundDown
        RoundDown_at_75
    End Enum

    ''' <summary>
    ''' Normal is the only 0 member, so an unset OvalSpokes field reads as Normal.
    ''' </summary>
    Enum OvalSpokeOrientation
        Normal
        AlwaysAtMjrAxis = 5
        AlwaysAtMnrAxis = 10
        UseSpokeConfigurationQuestion = 15
    End Enum

    ''' <summary>
    ''' Members after an explicit value continue from it, so Prairie is 5 and Ladder is 6.
    ''' </summary>
    Enum PatternType
        Sunburst
        Scallops
        Prairie = 5
        Ladder
    End Enum

    Structure PrairieSetup
        Dim PrairieSize As Single
        Dim MinPrairieSize As Single
    End Structure

    Structure RadiusBox
        Dim StartPoint As Point
        Dim EndPoint As Point
    End Structure

    ''' <summary>
    ''' No member is 0, so a JoineryInfo that never sets EyebrowRadiusDivisionType holds a value
    ''' outside the named members.
    ''' </summary>
    Enum RadiusDivisionType
        Standard = 1
        Parallel_To_Head = 2
        EqualDivision = 3
    End Enum

    Enum RectangleShapeTypes
        RectangleOnly
        AllowAllShapes
    End Enum

    Enum RoundEnum
        RoundAllValues
        OnlyRoundUnchangedValues
        NoRound
    End Enum

    Structure ScallopBar
        Dim ScallopCorner As ScallopJoinery
        Dim ScallopToSpoke As ScallopJoinery
        Dim ScallopDistFromDLO As Single
        Dim RadiusToRadiusMin As Single
        Dim RadiusToRadiusMinDefault As Single
        Dim MaxArc As Single
        Dim MinArc As Single
        Dim order As BarOrder
        Dim ScallopStruct As baseGrilleStructure
    End Structure

    ''' <summary>
    ''' Centered is the only 0 member, so both joinery fields of a new ScallopBar read as Centered
    ''' until set.
    ''' </summary>
    Enum ScallopJoinery
        Centered
        LappedToSpoke = 2
        LappedToSill = 4
        LappedToHead = 5
        TwoCutCentered = 7
        OneCutSide = 10
        OneCutSill = 15
    End Enum

    Structure ScallopPoint
        Dim Barangle As Single
        Dim x As Single
        Dim y As Single
    End Structure

    Structure SolidHubSettings
        Dim CustomSpecifySolidHubValid As Boolean
        Dim SolidHubRadius As Single
        Dim SolidHubValid As Boolean
        Dim SolidHubMjrRadius As Single
        Dim SolidHubMnrRadius As Single
        Dim SolidHubWidth As Single
        Dim SolidHubHeight As Single
        Dim SolidHubOffsetFromDO As Single
        Dim SolidHubXOffsetFromDO As Single
        Dim SolidHubEqualDO As Boolean
        Dim SolidHubEqualDOwithNoLowerOnly As Boolean
        Dim SolidHubType As SolidHubTypes
        Dim SplitSolidHubValid As Boolean
        Dim MultiRadiusValid As Boolean
        Dim NoInternalSolidHub As Boolean
    End Structure

    Enum SolidHubTypes
        TrueRadius
        Elliptical
    End Enum

    Enum SpecifyHubOptions
        NoHubSpecify
        StandardsOnly
        Always
    End Enum

    ''' <summary>
    ''' No member is 0, and the values jump from 2 to 5, 10 and 15, so the numbers cannot be used as
    ''' a count or an index.
    ''' </summary>
    Enum SpokeAngleType
        EqualAngle = 1
        EqualArchLengths = 2
        EqualArchLengthsFromCorner = 5
        Specified = 10
        EqualArchOnArc = 15
    End Enum

    ''' <summary>
    ''' StandardSpoke starts at 1, so Array is 2, Arrayed_To_Center 3, Arrayed_From_Sill 10 and
    ''' Arrayed_From_Inside_Hub 11.
    ''' </summary>
    Enum SpokeJoinery
        StandardSpoke = 1
        Array
        Arrayed_To_Center
        Arrayed_From_Sill = 10
        Arrayed_From_Inside_Hub
    End Enum

    Structure StaticOvalBars
        Dim BarNum As Integer
        Dim Segs() As StaticSeg
    End Structure

    Structure StaticSeg
        Dim Radius As Single
        Dim XOffset As Single
        Dim Yoffset As Single
        Dim SweepAngle As Single
        Dim BarNumber As Single
    End Structure

    Structure SurroundSettings
        Dim HasSurround As Boolean
        Dim SurroundSillOffsetfromDLO As Single
        Dim SurroundSideOffsetfromDLO As Single
        Dim SurroundHeadOffsetfromDLO As Single
        Dim SurroundSillWidth As Single     'based on label in Window
        Dim SurroundSideWidth As Single
        Dim SurroundHeadWidth As Single
    End Structure

    Structure TDLSettingsStructure
        Dim HasTDLGlass As Boolean
        Dim TDLGlassOffsetfromGlass As Single   'should not need all these but may take them out later
        Dim TDLGlassOffsetfromCLGrille As Single
    End Structure

    Enum VerticalAlignmentOptions
        Standard_True_Alignment
        Adjusted_Alignment_For_Non_Symmetrical_Alignment = 5 'Called Allow_Arr_Variences_From_True_Alignment
    End Enum

    Enum WideHighReference 'What dimensions do the Number of bars referece
        Daylight_Opening
        Number_Of_Bars
    End Enum

    Structure baseGrilleStructure
        Dim DrawGrilleBars As Boolean
        Dim BarThickness As Single
        Dim CheckRailBarThickness As Single 'Used if checkrails are Appl
        Dim DrawToCutLength As Boolean    'These two indicate grille to DLO or GLO offsets of lo
        Dim CopingOffset As Single
        Dim CopingOffsetSide As Single
        Dim CopingOffsetSill As Single
        Dim CopingOffsetHead As Single
        Dim CopingStartPoint As DivisionStartPointEnum
        Dim Glass As Glass
        Dim GBList As GrilleBarList
        Dim SurroundSettings As SurroundSettings
    End Structure

    Enum staticOvalOrientation
        HeightGreaterThanWidth
        WidthGreaterThanHeight = 5
    End Enum

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Only the visible answers of the "Number of Spokes" question change here. The three counts
    ''' come back as -1 on every path, whatever the glass shape.
    ''' </summary>
    Private Sub GetCompanyMaximums(ByVal oGlass As Glass, ByRef NumberWide As Integer, ByRef NumberHigh As Integer, ByRef NumberOfRadiusBars As Integer)
        NumberWide = -1
        NumberHigh = -1
        NumberOfRadiusBars = -1

        'Limit the spoke choices to the ones offered for this glass shape
        Dim oQuestion As Question = oGlass.Questions("Number of Spokes")
        ' A missing or hidden question is left untouched, including its current answer.
        If Not IsNothing(oQuestion) AndAlso oQuestion.Visible Then
            ' Hiding everything first means only the counts listed for the shape can be offered,
            ' and a shape not named below offers none.
            oQuestion.HideAllAnswers()
            Dim oAnswer As Answer
            Select Case oGlass.GlassShape
                Case WindowTypes.ERECTANGLEDRAWING, WindowTypes.EPalladianDrawing, WindowTypes.EPentDrawing, WindowTypes.EPentAFDrawing, WindowTypes.Round
                    For Each oAnswer In oQuestion.Answers
                        ' Matching is by exact value, so an answer such as 2.5 stays hidden for
                        ' every shape.
                        Select Case oAnswer.FloatValue
                            Case 1, 2, 3, 4, 5
                                oAnswer.Visible = True
                        End Select
                    Next
                Case WindowTypes.EBowDrawing
                    For Each oAnswer In oQuestion.Answers
                        Select Case oAnswer.FloatValue
                            Case 1, 2, 3, 4, 5, 6, 7
                                oAnswer.Visible = True
                        End Select
                    Next
                Case WindowTypes.ETriangleDrawing, WindowTypes.EEyebrow
                    For Each oAnswer In oQuestion.Answers
                        Select Case oAnswer.FloatValue
                            ' Triangles and eyebrows offer only even counts of 4, 6 or 8 spokes.
                            Case 4, 6, 8
                                oAnswer.Visible = True
                        End Select
                    Next
                Case WindowTypes.EARCH, WindowTypes.EGOTHIC
                    For Each oAnswer In oQuestion.Answers
                        Select Case oAnswer.FloatValue
                            ' Arches and gothic heads are the only shapes that offer zero spokes.
                            Case 0, 1, 2, 3, 4, 5, 6, 7
                                oAnswer.Visible = True
                        End Select
                    Next
                Case WindowTypes.ETrapezoidDrawing, WindowTypes.EParallelogramDrawing, WindowTypes.EClippedHeadDrawing, WindowTypes.EOctagonDrawing, WindowTypes.EStepHeadDrawing, WindowTypes.EQuarterEyebrow
                    For Each oAnswer In oQuestion.Answers
                        Select Case oAnswer.FloatValue
                            Case 1, 2, 3
                                oAnswer.Visible = True
                        End Select
                    Next
            End Select

            ' After the per-shape filter, a current answer that ended up hidden is replaced by the
            ' first visible answer in collection order. If the shape matched no case above, every
            ' answer stays hidden and the current answer is left as it was.
            oAnswer = oQuestion.Answers.Item(oQuestion.CurrentAnswer.BackendName)
            If Not oAnswer.Visible Then
                For Each oAnswer In oQuestion.Answers
                    If oAnswer.Visible Then
                        oQuestion.CurrentAnswer = oAnswer
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    Private Function GetJoineryType(ByVal oGlass As Glass) As JoineryInfo
        Dim d2 As Single
        Dim BarThickness As Single
        Dim ShapeType As WindowTypes
        Dim DirectionInfo As JoineryInfo

        ' Shape-based defaults follow the window type, not oGlass.GlassShape, so every glass in
        ' one window gets the same spoke angle type and eyebrow settings.
        ShapeType = window.WindowType

        ' Every field not set below keeps its type default of False, 0, Nothing or the enum's 0
        ' member. So ScallopJoinery.order starts as ScallopThenSpoke and
        ' ScallopJoinery.ScallopCorner as Centered.
        DirectionInfo.CustomSpecifyValid = True ' default to true unless set otherwise. specifically, iff outside arches.
        DirectionInfo.LowerRectangleYes_NoValid = True                     ' default true for all but iff outside arches.
        ' Scallops is the pattern type for every shape here, and nothing below changes it.
        DirectionInfo.PatternTypeInfo = PatternType.Scallops
        If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
            d2 = window.Dimensions("Frame Radius Point Offset").Value
        End If

        BarThickness = Grilleapp.BarThickness

        ' SpokeJoinery and SpokeAngleType have no member with value 0, so a fresh JoineryInfo
        ' would hold an unnamed 0 in both. That is why both are set on every path.
        DirectionInfo.SpokeJoinery = SpokeJoinery.StandardSpoke

        ' Arch-family shapes space spokes by equal arc length, and every other shape falls to
        ' equal angles.
        Select Case ShapeType
            Case WindowTypes.EArch
                DirectionInfo.SpokeAngleType = SpokeAngleType.EqualArchLengths
            Case WindowTypes.eGeorgianArchDrawing
                DirectionInfo.SpokeAngleType = SpokeAngleType.EqualArchLengths
            Case WindowTypes.EGothic
                DirectionInfo.SpokeAngleType = SpokeAngleType.EqualArchLengths
            Case WindowTypes.EGrilleDrawing
                DirectionInfo.SpokeAngleType = SpokeAngleType.EqualArchLengths
            Case WindowTypes.EQuarterArchDrawing
                DirectionInfo.SpokeAngleType = SpokeAngleType.EqualArchLengths
            Case WindowTypes.EEllipticalArchDrawing
                DirectionInfo.SpokeAngleType = SpokeAngleType.EqualArchLengths
            Case Else
                DirectionInfo.SpokeAngleType = SpokeAngleType.EqualAngle
        End Select

        'Define EyeBrow size - Grilles Company is looking for lower eyebrows to just be the ellipse piece for lower arch
        Select Case ShapeType
            ' Only these four shapes get eyebrow settings. For any other shape, EyebrowMultiplier
            ' and MinEyebrowRadiusRise stay 0.
            Case WindowTypes.EArch, WindowTypes.eGeorgianArchDrawing, WindowTypes.EGothic, WindowTypes.EGrilleDrawing
                ' Only an answer of exactly "Yes" selects 0.5, and any other answer uses the
                ' height test below.
                If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then      'if Rectangle pattern then half circle drop
                    DirectionInfo.EyebrowMultiplier = 0.5
                Else
                    ' The test is strict: a height of 19.99 gives 0.25, and a height of exactly 20
                    ' gives 0.2.
                    If window.Height < 20 Then
                        DirectionInfo.EyebrowMultiplier = 0.25                  'Other patterns are to look like as half the circle or less than returns ellipse
                    Else
                        DirectionInfo.EyebrowMultiplier = 0.2
                    End If
                End If

                ' The minimum rise is twice the application bar thickness, so a 0.75 bar gives a
                ' minimum rise of 1.5.
                DirectionInfo.MinEyebrowRadiusRise = (2 * BarThickness)
        End Select

        ' The LightSpeed offsets are copied straight from the application settings, the head
        ' offset to height and the side offset to width.
        DirectionInfo.LightSpeedHeightOffset = Grilleapp.LightSpeedOffsetHead
        DirectionInfo.LightSpeedWidthOffset = Grilleapp.LightSpeedOffsetSide

        Return DirectionInfo
    End Function

    ''' <summary>
    ''' The ByRef counts, hub type and strings are never written here. The result is only the
    ''' library's answer for this pattern object and the glass's index in the list.
    ''' </summary>
    Private Function SetSunburstStandards(ByVal oGlass As Glass, ByRef NumWide As Integer, ByRef NumHigh As Integer, ByRef NumRadius As Integer, ByRef NumSpokes As Integer, _
    ByRef HubType As HubType, Optional ByRef SpokeConfig As String = "", Optional ByRef HorizontalBars As String = "Top & Bottom", _
    Optional ByRef sRadiusType As String = "", Optional ByRef strAdditionalRectOptions As String = "") As Boolean
        ' Without a library object nothing is asked, and the function ends without a Return,
        ' yielding False, the Boolean default.
        If Not IsNothing(LibraryObject) Then
            Return CBool(LibraryObject.RunFunction("GetGrillePatternStandardNum", New Object() {Me, glass.IndexOf(oGlass)}))
        End If
    End Function

    Private Sub ValidateGAIandGlass()
    End Sub

    Private Sub SetCompanyDefaults(ByVal oGlass As Glass)
    End Sub

    Private Function CustomReorderGlass(ByVal window As Window, ByVal CurrentGlassOrder As GlassList)
    End Function

    Private Function CustomizePreviousBars(ByVal oglass As Glass, ByVal window As Window, ByVal DefaultPrevGBs As GrilleBarList, ByVal JoineryI As JoineryInfo)
    End Function

#End Region

End Class
