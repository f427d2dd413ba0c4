' Declares the option enums and value structures that a grille-pattern class uses to describe
' joinery, bar layout, frame components and support bars, along with a few geometry helpers and a
' routine that builds joinery settings for a glass. GetJoineryType starts from a JoineryInfo with
' fixed defaults. For a supplied glass, it also rewrites that glass's bar-count answers, using
' door or sidelite glass-size attributes or the door model, and then limits the count choices when
' bars are centered. Calculate_Perpendicular_Distance relies on Calculate_m_b for non-vertical
' lines and handles vertical lines itself. The remaining company routines return at once and
' change nothing.
Imports System.Math
Imports System.Windows
Imports System.Runtime.InteropServices
Imports ZALDETIA.Protean.Presentation
Imports WeltaRia

Partial Public Class GP2
    Inherits clsGrillePattern

#Region "Enums"

    ''' <summary>
    ''' JoineryInfo.CenterValid reads Only_When_Both_are_Not (0) in a fresh structure;
    ''' GetJoineryType sets it to Always.
    ''' </summary>
    Enum CenterValidTypes
        Only_When_Both_are_Not = 0
        Always = 1
    End Enum

    'Standard Frank bar location drop-down choices.
    Public Enum FrankDivisionStartPoint
        ''' <summary>
        ''' The first three members take their values from DivisionStartPointEnum (0, 1, 3), so a
        ''' numeric cast between the two enums keeps them; Based_From_True_DLO at 5 has no
        ''' counterpart there.
        ''' </summary>
        Based_From_DaylightOpening = DivisionStartPointEnum.Based_From_DaylightOpening
        Based_From_Glass = DivisionStartPointEnum.Based_From_Glass
        Based_From_OS_Frame = DivisionStartPointEnum.Based_From_OS_Frame
        Based_From_True_DLO = 5
    End Enum

    'Standard Frank bar location drop-down choices.
    Public Enum FrankDivisionEndPoint
        ''' <summary>
        ''' DLO equals DivisionType.DaylightOpening (0), but CenterLine here is 5 while
        ''' DivisionType.CenterLine is 1, so only DLO keeps its meaning under a numeric cast between
        ''' the two.
        ''' </summary>
        DLO = DivisionType.DaylightOpening
        CenterLine = 5
    End Enum
    Enum FLWType
        ''' <summary>
        ''' Values are spaced rather than consecutive (0, 1, 5, 10), and an unset
        ''' FrankSetting.StandardFrankType reads LitePattern13 because it is 0.
        ''' </summary>
        LitePattern13 = 0
        LitePattern14 = 1
        LitePattern12 = 5
        Custom = 10
    End Enum
    'Standard division start point drop-down choices.
    Public Enum DivisionStartPointEnum
        ''' <summary>
        ''' Value 2 is unused, so Based_From_OS_Frame is 3; an unset field of this type reads
        ''' Based_From_DaylightOpening.
        ''' </summary>
        Based_From_DaylightOpening = 0
        Based_From_Glass = 1
        Based_From_OS_Frame = 3
    End Enum

    'Standard division end point drop-down choices.
    Public Enum DivisionType
        DaylightOpening = 0
        CenterLine = 1
    End Enum
    'Internal bar start point drop-down choices.
    Enum InternalStartPointEnum
        ''' <summary>
        ''' Here Glass is 0 and DaylightOpening is 5, the reverse of the other start-point enums, so
        ''' an unset InternalSpacerOffsetPoint means Based_From_Glass.
        ''' </summary>
        Based_From_DaylightOpening = 5
        Based_From_Glass = 0
    End Enum

    'Standard horizontal bar options - top and bottom, top only or bottom only.
    Enum HorizontalBarOptions
        ''' <summary>
        ''' Members are implicitly numbered 0 to 3, so an unset StandardHorzBars reads
        ''' Top_And_Bottom.
        ''' </summary>
        Top_And_Bottom
        Top_Only
        Bottom_Only
        None
    End Enum

    'Standard vertical bar options - left and right, left only or right only.
    Enum VerticalBarOptions
        ''' <summary>
        ''' Implicitly numbered 0 to 3, so an unset StandardVertBars reads Left_And_Right.
        ''' </summary>
        Left_And_Right
        Left_Only
        Right_Only
        None
    End Enum

    'Standard Frank bar location drop-down choices.
    Public Enum TopBarDivisionTypes
        ''' <summary>
        ''' ShortPoint is 5, so an unset SecondFrankBarDivisionPoint reads TallPoint.
        ''' </summary>
        TallPoint = 0
        ShortPoint = 5
    End Enum
    'Standard spoke options drop-down choices.
    Public Enum SpokeOptionsEnum
        NA = 0
        Draw1Spoke = 1
        AllowSpokeSelection = 2
    End Enum

    'Pattern types - Prairie, Double Prairie, Ladder, Frank (H and S).
    Enum PatternTypes
        ''' <summary>
        ''' Spaced by 5; an unset JoineryInfo.PatternType reads Prairie.
        ''' </summary>
        Prairie = 0
        DblPrairie = 5
        Ladder = 10
        Frank = 15
    End Enum

    Public Enum StandardOptions
        Prairie = 0
        Perimeter = 1
        PerimeterAroundUnits = 5
    End Enum
    'Joinery values. Offsets unique to joinery exempt shapes. Start point needed.
    Public Enum ConstructionType
        ''' <summary>
        ''' Members after Miter are implicitly 1, 2 and 3, so every ConstructionType field in a new
        ''' CompSettings starts as Miter.
        ''' </summary>
        Miter = 0
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum

    Public Enum CheckRailSetups
        Vertical = 0
        Horizontal = 1
        VerticalAndHorizontal = 2
        SelectperBar = 3
    End Enum

    ''' <summary>
    ''' None is 0, so a new CompSegment has no orientation until one is assigned.
    ''' </summary>
    Enum CSOrientation
        None
        Sill
        LeftSide
        Head
        RightSide
        LeftStepHead
        RightStepHead
        OctagonHead
    End Enum

    Enum SupportBarOrientations
        none = 0
        AllComponents = 5
        VerticalComponentsOnly = 10
        Headonly = 15
        SillOnly = 20
        HorizontalComponentsOnly = 25
        SillAndSides = 30
    End Enum
    Enum SupportBarDivision
        UnitHeight = 0
        ShortSide = 5
        ExtQuarterCircleTallSide = 10 'For PO and similar
        ExtQuarterEyebrowTallSideVisible = 11 'For PO and similar
        ExtEyebrowShortSideVisible = 12 'For PO and similar
        BetweenPrairieBars = 15
    End Enum
    Enum SupportBarsValid
        None = 0
        StubSupports = 5
        FullSupports = 10
        OptionalSupports = 15
        MidBarSupport = 20
    End Enum
    ''' <summary>
    ''' MustMatch is implicitly 0 and is therefore the value of an unset
    ''' JoineryInfo.BringThroughOption; the other members jump to 5 and 10.
    ''' </summary>
    Enum BringThroughOptions
        MustMatch
        CanDiffer = 5
        MustMatchAnyGDT = 10
    End Enum


#End Region

#Region "Structures"

    Structure AnswerStructure
        Dim Name As String
        Dim Visible As Boolean
        Dim FloatValue As Single
    End Structure

    Structure QuestionStructure
        Dim Name As String
        Dim QuestionType As QuestionTypes
        Dim Visible As Boolean
        ''' <summary>
        ''' ArrayList holds untyped items, so code that reads Answers must cast what it gets back.
        ''' </summary>
        Dim Answers As ArrayList
    End Structure

    Structure QtsQuestionList
        Dim alQTS As ArrayList
    End Structure
    ''' <summary>
    ''' Holds one frame component's geometry: the generic segment alongside its line or radius form,
    ''' joinery and cut angles, end points and length, plus radius and bounding-box data for curved
    ''' parts.
    ''' </summary>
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
        'Radius Curve Variables
        Dim OSRadius As Single
        Dim ISRadius As Single
        Dim RadiusStartAngle As Double
        Dim RadiusEndAngle As Double
        Dim RadiusSweepAngle As Double
        Dim OAWidth As Single '-Outside box boundary parameters
        Dim OAHeight As Single
        Dim OAStartX As Single
        Dim OAStartY As Single
        Dim RadiusBox As RadiusBox
    End Structure
    ''' <summary>
    ''' Offset (O) and T values come in one field per side (sill, side, left, right, head); the
    ''' ConstructionType fields all start as Miter.
    ''' </summary>
    Structure CompSettings
        Dim SillO As Single
        Dim SideO As Single
        Dim LeftSideO As Single
        Dim RightSideO As Single
        Dim HeadO As Single
        Dim SillT As Single
        Dim SideT As Single
        Dim LeftSideT As Single
        Dim RightSideT As Single
        Dim HeadT As Single
        Dim RectSill As ConstructionType
        Dim RectHead As ConstructionType
        Dim PolyPointHead As ConstructionType
        Dim PolyPointSill As ConstructionType
        Dim PolyTrapSSide As ConstructionType
        Dim PolyTrapTSide As ConstructionType
        Dim PolyClipHead As ConstructionType
        Dim PolyParaSill As ConstructionType
        Dim PolyParaHead As ConstructionType
        Dim RadSill As ConstructionType
        Dim RadEyeSill As ConstructionType
        Dim RadQEyeTSide As ConstructionType
        Dim RadExtEyeSide As ConstructionType
        Dim RadGothicHead As ConstructionType
    End Structure

    Structure FrankSetting
        Dim StandardFrankSize As Single
        Dim FrankSizeVisible As Boolean
        Dim FrankDivStartPoint As FrankDivisionStartPoint
        Dim FrankDivEndPoint As FrankDivisionEndPoint
        Dim StandardFrankType As FLWType
        Dim StandardFullVerticalBar As Boolean   '-Allows vertical bars above
        Dim StandardFullHorizontalBar As Boolean 'Allows effect of adjusting the above bar size based on bar location.
        Dim ShowFrankType As Boolean
        Dim SecondFrankBarDivisionPoint As TopBarDivisionTypes   '-Second bar location divisions
        Dim AllowExtraVerticalBars As Boolean          'Allows a frank customer to add extra vertical bars.
        Dim ExtraBarDivisionType As DivisionType 'Defines where the extra frank vertical bars will be added; to the DLO or to the divisions
        Dim StandardNumWide As Integer      'Extra frank bars
    End Structure

    ''' <summary>
    ''' GetJoineryType returns this by value, and any field that function does not set keeps its
    ''' zero default, for example DivisionEndPoint = DaylightOpening and PatternType = Prairie.
    ''' </summary>
    Structure JoineryInfo
        'Neccessary for internal bars
        Dim InternalBarThickness As Single
        Dim InternalDrawn2InsideSpacer As Boolean
        Dim InternalInsideSpacerOffset As Single
        Dim InternalSpacerOffsetPoint As InternalStartPointEnum
        Dim AllDOsSame As Boolean
        Dim ExteriorGrilles As baseGrilleStructure
        Dim InteriorGrilles As baseGrilleStructure
        Dim InternalGrilles As baseGrilleStructure
        Dim MinDaylightOpening As Single
        Dim MaxDaylightOpening As Single
        Dim MinCenterVerticalDLO As Single
        Dim MinCenterHorizontalDLO As Single
        Dim StandardType As StandardOptions
        Dim PerimeterValid As Boolean   'As in, valid for DO sizings AND check to see sharing relationship
        Dim CenterValid As CenterValidTypes
        Dim DivisionEndPoint As DivisionType
        Dim DivisionStartPoint As DivisionStartPointEnum
        Dim VerticalAlignmentTolerance As Single
        Dim HorizontalAlignmentTolerance As Single
        'The fun company specific settings.
        Dim LightSpeedHeightOffset As Single
        Dim LightSpeedWidthOffset As Single
        Dim LightSpeed_SillOffset As Single
        Dim LightSpeed_HeadOffset As Single
        Dim SurroundSettings As SurroundSettings
        Dim ReorderGlass As Boolean
        Dim DOSizing As Boolean
        Dim upperGlassVertOffset As Single
        Dim SpokeOptions As SpokeOptionsEnum
        Dim SplitSillBar As Boolean
        Dim SillSupport As Boolean 'Make a sill support from a split sill bar
        Dim SupportBarPurpose As SupportBarOrientations 'pC based product types.
        Dim VerticalSupportBarDivision As SupportBarDivision
        Dim HorizontalSupportBarDivision As SupportBarDivision
        Dim SupportBarCustomization As SupportBarCustomizationPerShape
        Dim SupportBarsValid As SupportBarsValid 'So, can the support bars be sold as extra stock piece or are they required to match?
        Dim StandardHorzBars As HorizontalBarOptions
        Dim StandardVertBars As VerticalBarOptions
        Dim StandardDOSize As Single
        Dim StandardBarToBarSpacing As Single
        Dim standardLadders As LadderSegs
        Dim StandardNumberOfSpokes As Single
        Dim PatternType As PatternTypes
        Dim LockMultiDLODivisionType As Boolean
        Dim CustomSpecifyValid As Boolean
        Dim FrankSettings As FrankSetting
        Dim BringThroughOption As BringThroughOptions
        Dim HeadSillIntersectionInvalid As Boolean
        'Checkrail
        Dim CheckrailThickness As Single
        Dim CheckrailSetup As CheckRailSetups
        Dim HasCheckrail As Boolean
        Dim InternalBarThickness_Checkrail As Single
    End Structure

    Structure RadiusBox
        Dim StartPoint As Point
        Dim EndPoint As Point
    End Structure

    Structure LadderSegs
        Dim LadderCount As Integer
        Dim Head As Integer
        Dim LeftSide As Integer
        Dim RightSide As Integer
        Dim Sill As Integer
    End Structure

    Structure Offsets
        ''' <summary>
        ''' In a new Offsets the arrays are Nothing until assigned, so readers must allocate or
        ''' check them before indexing.
        ''' </summary>
        Dim HeadOffsets As Single()
        Dim LeftOffsets As Single()
        Dim RightOffsets As Single()
        Dim SillOffsets As Single()
    End Structure

    ''' <summary>
    ''' JoineryInfo holds three of these, one each for exterior, interior and internal grilles.
    ''' </summary>
    Structure baseGrilleStructure
        Dim DrawGrilleBars As Boolean
        Dim BarThickness As Single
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

    Structure SurroundSettings
        Dim HasSurround As Boolean
        Dim SurroundSillOffsetfromDLO As Single
        Dim SurroundSideOffsetfromDLO As Single
        Dim SurroundHeadOffsetfromDLO As Single
        Dim SurroundSillWidth As Single
        Dim SurroundSideWidth As Single
        Dim SurroundHeadWidth As Single
    End Structure

    Structure SupportBarCustomizationPerShape
        Dim HalfRoundAboveSpringline_SpringlineBarOffset As Single
        Dim QuarterRoundAboveSpringline_SupportBarAdjust As Single
        Dim ExtendedQuarterShapes_DrawBothHorizontalSupports As Boolean
    End Structure

#End Region

#Region "Variables"

#End Region

#Region "Utility Functions"
    Private Function CalcLength(ByVal sx1 As Single, ByVal sy1 As Single, _
                                ByVal sx2 As Single, ByVal sy2 As Single) As Single
        ' Euclidean distance, computed in Double by Sqrt and narrowed to Single on return; points
        ' (0,0) and (3,4) give 5.
        Return Sqrt((sx1 - sx2) ^ 2 + (sy1 - sy2) ^ 2)
    End Function

    Private Sub Calculate_m_b(ByVal sStartx As Single, ByVal sStarty As Single, ByVal sEndX As Single, ByVal sEndY As Single, ByRef dM As Double, ByRef dB As Double)
        'Calculates the slope, m, and y-intercept, b, for a line defined by 2 points.
        Try
            ' For (0,0) and (2,2) this gives m = 1 and then b = 0. When the x values are equal,
            ' floating division yields infinity or NaN rather than throwing, which is why the
            ' caller treats near-vertical lines separately.
            dM = (sStarty - sEndY) / (sStartx - sEndX)
            dB = sStarty - (dM * sStartx)
        Catch ex As Exception
        End Try
    End Sub

    Private Function Calculate_Perpendicular_Distance(ByVal dLineStartX As Double, ByVal dLineStartY As Double, ByVal dLineEndX As Double, ByVal dLineEndY As Double, ByVal sX As Double, ByVal sY As Double) As Double
        'Calculates the perpendicular distance from a line defined by two points to a third point. http://www.engineeringtoolbox.com/distance-relationship-between-two-points-d_1854.html
        Dim dInterceptValue As Double 'b
        Dim dSlope As Double 'm
        Dim dPerpendicularDistance As Double
        ' Lines whose end x values differ by less than 0.001 count as vertical, where the slope
        ' form breaks down; the distance is then the x gap, so the line x = 1 and the point (4,2)
        ' give 3.
        If Abs(dLineStartX - dLineEndX) < 0.001 Then
            dPerpendicularDistance = Abs(sX - dLineStartX)
        Else
            Call Calculate_m_b(dLineStartX, dLineStartY, dLineEndX, dLineEndY, dSlope, dInterceptValue)
            ' Distance is |y - m x - b| / sqrt(m^2 + 1); for the line through (0,0) and (2,2) and
            ' the point (0,2), that is |2 - 0 - 0| / sqrt(2), about 1.414.
            dPerpendicularDistance = Abs(sY - dSlope * sX - dInterceptValue) / Sqrt(dSlope ^ 2 + 1)
        End If
        Return dPerpendicularDistance
    End Function
#End Region
    
#Region "Company Specific Settings - Remove or Modify"
    ''' <summary>
    ''' Builds the joinery settings from fixed defaults; when a glass is given, it also changes that
    ''' glass's bar-count answers as a side effect before returning.
    ''' </summary>
    Private Function GetJoineryType(ByVal oglass As Glass) As JoineryInfo
        Dim JoineryType As JoineryInfo
        JoineryType.StandardDOSize = 3.0
        JoineryType.SupportBarsValid = SupportBarsValid.StubSupports
        JoineryType.SupportBarPurpose = SupportBarOrientations.AllComponents
        JoineryType.HorizontalSupportBarDivision = SupportBarDivision.BetweenPrairieBars
        JoineryType.VerticalSupportBarDivision = SupportBarDivision.BetweenPrairieBars
        JoineryType.CenterValid = CenterValidTypes.Always
        ' Both minimum center daylight openings follow StandardDOSize, so both become 3.0.
        JoineryType.MinCenterHorizontalDLO = JoineryType.StandardDOSize
        JoineryType.MinCenterVerticalDLO = JoineryType.StandardDOSize
        If oglass IsNot Nothing Then
            ' The answer changes below run only when the division-type answer's backend name
            ' contains Typical.
            If oglass.Questions("Grille Division Type").CurrentAnswer IsNot Nothing Then
                If oglass.Questions("Grille Division Type").CurrentAnswerBackendName.Contains("Typical") Then
                    ' Non-sliding products take bar counts from the door or sidelite glass size;
                    ' sliding products take them from the door model instead.
                    If Not window.ProductType.ToString.Contains("Sliding") Then
                        Dim groupDoor As QuestionGroup = window.QuestionGroups("Door Panel")
                        Dim Questiondoor As Question
                        If groupDoor IsNot Nothing Then
                            Questiondoor = groupDoor.Questions("Glass Size")
                        End If
                        Dim DoorSizeAnswer As String
                        If Questiondoor IsNot Nothing Then
                            If Questiondoor.Visible Then
                                DoorSizeAnswer = Questiondoor.CurrentAnswerBackendName
                            End If
                        End If
                        ' Len returns 0 for an unset string, so when the door panel question is
                        ' missing, hidden or unanswered, the sidelite panel's glass size is tried
                        ' next.
                        If Len(DoorSizeAnswer) = 0 Then
                            groupDoor = window.QuestionGroups("Sidelite Panel")
                            Questiondoor = Nothing
                            If groupDoor IsNot Nothing Then
                                Questiondoor = groupDoor.Questions("Sidelite Glass Size")
                            End If
                            If Questiondoor IsNot Nothing Then
                                If Questiondoor.Visible Then
                                    DoorSizeAnswer = Questiondoor.CurrentAnswerBackendName
                                End If
                            End If
                        End If


                        ' If neither panel yields a size, the bar counts are left unchanged.
                        If Len(DoorSizeAnswer) > 0 Then
                            Dim SupportBarsWide As String
                            SupportBarsWide = window.LookupAttribute("198", "Border", DoorSizeAnswer, "Support Bars Wide")
                            ' A looked-up value is applied only when it is non-empty and numeric,
                            ' and it then selects the Number Wide answer with that name.
                            If Len(SupportBarsWide) > 0 And IsNumeric(SupportBarsWide) Then
                                oglass.Questions("Number Wide").CurrentAnswer = oglass.Questions("Number Wide").Answers(SupportBarsWide)
                            End If
                            Dim SupportBarsHigh As String
                            SupportBarsHigh = window.LookupAttribute("198", "Border", DoorSizeAnswer, "Support Bars High")
                            ' The same rule applies to the high count, which selects the Number
                            ' High answer named by the looked-up value.
                            If Len(SupportBarsHigh) > 0 And IsNumeric(SupportBarsHigh) Then
                                oglass.Questions("Number High").CurrentAnswer = oglass.Questions("Number High").Answers(SupportBarsHigh)
                            End If
                            ' Glass 10 or less wide overrides the looked-up counts: vertical bars
                            ' become Centered and both counts go to 0, but only when the glass has
                            ' a Vertical Bars question.
                            If oglass.Width <= 10 Then
                                If oglass.Questions("Vertical Bars") IsNot Nothing Then
                                    oglass.Questions("Vertical Bars").CurrentAnswer = oglass.Questions("Vertical Bars").Answers("Centered")
                                    oglass.Questions("Number Wide").CurrentAnswer = oglass.Questions("Number Wide").Answers("0")
                                    oglass.Questions("Number High").CurrentAnswer = oglass.Questions("Number High").Answers("0")
                                End If
                            End If
                        End If

                    Else

                        ' The Embossed, Flat, Cambered Top and Round Top door models get 2 bars
                        ' high; any other or missing model gets 3.
                        Dim blnTallBar As Boolean = False
                        If window.QuestionGroups("Garden") IsNot Nothing Then
                            If window.QuestionGroups("Garden").Questions("Door Model") IsNot Nothing Then
                                If window.QuestionGroups("Garden").Questions("Door Model").CurrentAnswer IsNot Nothing Then
                                    Select Case window.QuestionGroups("Garden").Questions("Door Model").CurrentAnswerBackendName
                                        Case "Embossed", "Flat", "Cambered Top", "Round Top"
                                            blnTallBar = True
                                    End Select
                                End If
                            End If
                        End If
                        If blnTallBar Then
                            oglass.Questions("Number High").CurrentAnswer = oglass.Questions("Number High").Answers("2")
                        Else
                            oglass.Questions("Number High").CurrentAnswer = oglass.Questions("Number High").Answers("3")
                        End If
                    End If
                End If
            End If
            ' Runs for every supplied glass, whatever its division type: a Centered answer leaves
            ' 0 as the only visible Number Wide choice, and AndAlso skips the answer check when
            ' the question is absent.
            If oglass.Questions("Vertical Bars") IsNot Nothing AndAlso oglass.Questions("Vertical Bars").CurrentAnswerBackendName = "Centered" Then
                oglass.Questions("Number Wide").HideAllAnswers()
                oglass.Questions("Number Wide").Answers("0").Visible = True
            End If
            ' This applies the same restriction to Number High when horizontal bars are Centered.
            If oglass.Questions("Horizontal Bars").CurrentAnswerBackendName = "Centered" Then
                oglass.Questions("Number High").HideAllAnswers()
                oglass.Questions("Number High").Answers("0").Visible = True
            End If
        End If
        Return (JoineryType)
    End Function
    ''' <summary>
    ''' Returns at once, so Valid keeps whatever values the caller passed in.
    ''' </summary>
    Private Sub ValidateGAIandGlass(ByRef Valid As Boolean())
        Return
    End Sub
    ''' <summary>
    ''' Returns at once without reading or changing the glass.
    ''' </summary>
    Private Sub GetCompanyMaximums(ByVal oGlass As Glass)
        Return
    End Sub

    ''' <summary>
    ''' Returns at once; the glass keeps its current answers.
    ''' </summary>
    Private Sub SetCompanyDefaults(ByVal oGlass As Glass)
        Return
    End Sub

    ''' <summary>
    ''' Returns Nothing, so callers receive no reordered glass list.
    ''' </summary>
    Private Function CustomReorderGlass(ByVal window As Window, ByVal CurrentGlassOrder As GlassList)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for any input, so callers receive no customized bar list in place of
    ''' DefaultPrevGBs.
    ''' </summary>
    Private Function CustomizePreviousBars(ByVal oglass As Glass, ByVal window As Window, ByVal DefaultPrevGBs As GrilleBarList, ByVal JoineryI As JoineryInfo)
        Return Nothing
    End Function
#End Region

End Class
