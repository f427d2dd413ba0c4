' Defines the diamond grille pattern's settings types and the helpers that set its defaults and
' read custom values from outside the class. JoineryInfo bundles division, offset, checkrail,
' surround, rounding and TDL choices. GetJoineryType fills in diamond defaults for the caller.
' GetStandardNum lets an optional library object decide whether standard wide and high counts
' apply, then reads those counts from the pattern's property bag through
' GetCustomGrillePatternProperty. SetCompanyDefaults sets the initial answers of the glass's count
' questions directly.
Option Strict Off
Option Explicit On
Imports ZALDETIA.DataLayer
Imports System.Math
Imports ZALDETIA.ComponentLibrary.SpringBuilder


''' <summary>
''' GP25 Grille Pattern - Diamond
''' </summary>
''' <remarks></remarks>
Partial Public Class GP25
    Inherits clsGrillePattern

    ' Enumnerations *******************************************************************************
    Enum PatternTypes
        ''' <summary>
        ''' GetJoineryType always sets Diamond here, whatever pattern type the caller passed in.
        ''' </summary>
        Rectangle = 0
        Diamond = 1
        Cross = 2
    End Enum

    ''' <summary>
    ''' GetJoineryType selects Equal_Daylights, so divisions follow daylight spacing rather than
    ''' centerline spacing unless a caller changes it afterwards.
    ''' </summary>
    Public Enum DivisionType
        Equal_Daylights = 0
        Equal_CenterLines = 1
    End Enum

    Enum OctagonDivisionType
        FollowDivisionType = 0
        ThreeDivsionToCorners = 1
        DivisionFromCorners = 2
    End Enum

    Enum DivisionStartPointEnum
        Daylight_Opening = 0
        Glass = 1
    End Enum

    ''' <summary>
    ''' The numbers here do not match DivisionStartPointEnum, so the two enums must not be converted
    ''' through their integer values: Glass is 0 here but 1 there, and Daylight_Opening is 5 here
    ''' but 0 there.
    ''' </summary>
    Enum InternalStartPointEnum
        Glass = 0
        Daylight_Opening = 5  'Can be used as an offset in calculations
    End Enum

    Enum CheckRailSetups
        Vertical = 0
        Horizontal = 1
        VerticalAndHorizontal = 2
        SelectperBar = 3
    End Enum

    Enum VerticalAlignmentOptions
        Standard_True_Alignment = 0
        Adjusted_Alignment_For_Non_Symmetrical_Alignment = 5
    End Enum

    ''' <summary>
    ''' The members step by 5, so code that compares or stores the integer must use 0, 5, 10 and 15,
    ''' not 0 to 3.
    ''' </summary>
    Enum MatchHeadSill
        No = 0
        YesAlwaysHead = 5
        YesAlwaysSill = 10
        YesOptional = 15
    End Enum

    Enum WideHighReference
        Daylight_Opening = 0
        Number_Of_Bars = 1
        DiamondNumberOfTouches = 2
    End Enum

    ''' <summary>
    ''' Only Miter has an explicit value, so the lap types take 1, 2 and 3 in declared order;
    ''' reordering the members would change any stored numbers.
    ''' </summary>
    Enum ConstructionType
        Miter = 0
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum

    Enum CSOrientation
        None = 0
        Sill = 1
        LeftSide = 2
        Head = 3
        RightSide = 4
        LeftStepHead = 5
        RightStepHead = 6
        OctagonHead = 7
    End Enum

    Enum RoundEnum
        RoundAllValues = 0
        OnlyRoundUnchangedValues = 1
        NoRound = 2
    End Enum

    Enum BringThroughOptions
        MustMatch = 0
        HorizontalVaries = 1
        VerticalVaries = 2
    End Enum

    Enum BringThroughValidationOptions
        CheckAllMinDistance = 0
        CheckHorzMinDistance = 5
        CheckVertMinDistance = 10
        CheckNoMinDistance = 15
    End Enum

    ''' <summary>
    ''' No values are given, so these are 0, 1 and 2 in declared order, and All is the highest.
    ''' </summary>
    Enum CustomSpecifyDirections
        LeftToRight_BottomToTop_Only
        LeftToRight_TopToBottom_Only
        All
    End Enum

    ''' <summary>
    ''' Being a structure, a JoineryInfo is copied field by field on assignment, so a change to one
    ''' copy does not reach another unless it is passed ByRef, as GetJoineryType does.
    ''' </summary>
    Structure JoineryInfo
        Dim AllDOsSame As Boolean
        Dim DivisionType As DivisionType
        Dim DivisionStartPoint As DivisionStartPointEnum
        Dim OctagonDivision As OctagonDivisionType '0=Follows division type, divisions end at corners, begin end at corners
        Dim OctagonOffsetFromCorner As Single
        Dim MatchHeadSillValid As MatchHeadSill
        Dim MatchHeadSillOffset As Single
        Dim VerticalAlignment As VerticalAlignmentOptions
        Dim InternalBarThickness As Single 'used to hold internal bar width since bars are not in gba
        Dim InternalDrawn2InsideSpacer As Boolean 'true means internal grid is offset and drawn to inside spacer of main grid
        Dim InternalInsideSpacerOffset As Single
        Dim InternalSpacerOffsetPoint As InternalStartPointEnum
        Dim ExteriorGrilles As baseGrilleStructure
        Dim InteriorGrilles As baseGrilleStructure
        Dim InternalGrilles As baseGrilleStructure
        Dim CheckrailThickness As Single 'used to size checkrail bar
        Dim CheckrailSetup As CheckRailSetups
        Dim HasCheckrail As Boolean
        Dim InternalBarThickness_Checkrail As Single
        Dim DiamondMinAngle As Single
        Dim WideHighReference As WideHighReference
        Dim PatternType As PatternTypes
        Dim LightSpeedHeightOffset As Single
        Dim LightSpeedWidthOffset As Single
        Dim LightSpeedHeightOffset_ForAnswerVis As Single
        Dim LightSpeedWidthOffset_ForAnswerVis As Single
        Dim LightSpeed_SillOffset As Single
        Dim LightSpeed_HeadOffset As Single
        Dim SurroundSettings As SurroundSettings
        Dim CustomSpecifyValid As Boolean
        Dim CustomSpecifyRounding As RoundEnum
        Dim AlwaysUseCustomSpecify As Boolean
        Dim CustomSpecifyDirectionApplicable As CustomSpecifyDirections
        Dim ReorderGlass As Boolean
        Dim LockMultiDLODivisionType As Boolean
        Dim RoundBarXLocationsfromGlass As Boolean
        Dim RoundBarYLocationsfromGlass As Boolean
        Dim RoundBarLocationsTolerance As Single
        Dim BringThroughOption As BringThroughOptions
        Dim MatchTopEdgeDLO As Boolean
        Dim MatchDLOOffset As Single
        Dim Filltype As GrilleBarFillType
        Dim XPatternValid As Boolean
        Dim SkipDiamondCornerBars As Boolean
        Dim LiteCounterSettings As LiteCountSettings
        Dim TDLSettings As TDLSettingsStructure
        Dim BringThroughValidation As BringThroughValidationOptions
        Dim Standard_Cross_Size As Single
        Dim MinDLODistance As Single
    End Structure

    Structure LiteCountSettings
        Dim CountTDLLites As Boolean
    End Structure

    ''' <summary>
    ''' This is private to the class, unlike the other settings structures, so its counts cannot be
    ''' passed to or returned from public members.
    ''' </summary>
    Private Structure LiteCounts
        Dim RectLites As Integer
        Dim RadLites As Integer
        Dim TotalLites As Integer
        Dim GothicLites As Integer
        Dim ScallopLites As Integer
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

    Structure TDLSettingsStructure
        Dim HasTDLGlass As Boolean
        Dim TDLGlassOffsetfromGlass As Single
        Dim TDLGlassOffsetfromCLGrille As Single
    End Structure

    ' Local Variables =================================================================================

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

    ''' <summary>
    ''' Holds per-side values plus one ConstructionType for each listed frame shape edge; unset
    ''' fields default to 0, which is Miter.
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
        Dim RectSill As ConstructionType 'left edge must pass through as edge strip must connect to rectangle sight line midpoint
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

    Structure QtsQuestionList
        Dim alQTS As ArrayList
    End Structure

    Structure QuestionStructure
        Dim Name As String
        Dim QuestionType As QuestionTypes
        Dim Visible As Boolean
        Dim Answers As ArrayList
    End Structure

    Structure AnswerStructure
        Dim Name As String
        Dim Visible As Boolean
        Dim FloatValue As Single
    End Structure

    Public Structure RadiusBox
        Dim StartPoint As Point
        Dim EndPoint As Point
    End Structure

    Structure baseGrilleStructure 'Because these are all copied when set equal
        Dim DrawGrilleBars As Boolean
        Dim BarThickness As Single
        Dim CheckRailBarThickness As Single
        Dim DrawToCutLength As Boolean '2/1 keep for backward compatibility
        Dim CopingOffset As Single '2/1 keep for backward compatibility
        Dim CopingOffsetSide As Single '2/1 keep for backward compatibility
        Dim CopingOffsetSill As Single '2/1 keep for backward compatibility
        Dim CopingOffsetHead As Single '2/1 keep for backward compatibility
        Dim CopingStartPoint As DivisionStartPointEnum '2/1 keep for backward compatibility
        Dim Glass As Glass
        Dim GBList As GrilleBarList
        Dim SurroundSettings As SurroundSettings
    End Structure

    ''' <summary>
    ''' Returns True only when the library object exists, its GetGrillePatternStandardNum call
    ''' returns True, and at least one count read back is 1 or more. Both arrays are always cut to
    ''' one element on that path, which discards what the caller passed in. Example: wide 0 and high
    ''' 2 gives (True And False), so the result stays True; wide 0 and high 0 gives False.
    ''' </summary>
    Private Function GetStandardNum(ByVal GlassNum As Integer, ByRef StdNumWide As Integer(), ByRef StdNumHigh() As Integer) As Boolean
        Dim RunMethod As Boolean = False
        Dim Value As Object

        ' With no library object, RunMethod stays False and the arrays are left untouched.
        If Not IsNothing(LibraryObject) Then
            ' Option Strict Off lets the returned Object convert implicitly to Boolean, and
            ' GlassNum is passed on only to the library function.
            RunMethod = LibraryObject.RunFunction("GetGrillePatternStandardNum", New Object() {Me, GlassNum})
        End If
        If RunMethod Then
            ' ReDim without Preserve also zeroes the element, so a missing property below leaves
            ' its count at 0.
            ReDim StdNumWide(0)
            ReDim StdNumHigh(0)
            Value = GetCustomGrillePatternProperty(Me, "Standard Settings - Number Wide")
            If Not IsNothing(Value) Then StdNumWide(0) = CInt(Value)
            Value = GetCustomGrillePatternProperty(Me, "Standard Settings - Number High")
            If Not IsNothing(Value) Then StdNumHigh(0) = CInt(Value)
            ' The library call is kept only if at least one count is usable; a single positive
            ' direction is enough.
            If StdNumWide(0) < 1 And StdNumHigh(0) < 1 Then RunMethod = False
        End If

        Return RunMethod
    End Function

    ''' <summary>
    ''' Writes the diamond defaults into the caller's structure and returns the same values. Fields
    ''' not assigned here keep whatever the caller already held.
    ''' </summary>
    Private Function GetJoineryType(ByRef CustomJoinery As JoineryInfo, ByVal oGlassRef As Glass) As JoineryInfo

        CustomJoinery.PatternType = PatternTypes.Diamond
        CustomJoinery.AllDOsSame = False
        CustomJoinery.DivisionType = DivisionType.Equal_Daylights
        CustomJoinery.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening
        CustomJoinery.OctagonDivision = OctagonDivisionType.FollowDivisionType

        'Custom Visualization Settings
        CustomJoinery.WideHighReference = WideHighReference.Daylight_Opening
        ' The offsets are copied from Grilleapp at call time, so later changes there do not update
        ' an already filled JoineryInfo.
        CustomJoinery.LightSpeedHeightOffset = Grilleapp.LightSpeedOffsetHead
        CustomJoinery.LightSpeedWidthOffset = Grilleapp.LightSpeedOffsetSide

        Return CustomJoinery

    End Function

    Private Sub ValidateGAIandGlass(ByRef Valid() As Boolean)
        ' Put code here to validate the GAI object

        ' Put code here to validate the glass object

    End Sub

    ''' <summary>
    ''' Answers are looked up by the key "3" in each question's Answers collection, so both
    ''' questions must offer that key.
    ''' </summary>
    Private Sub SetCompanyDefaults(ByVal oGlass As Glass)
        ' This code sets seleted question answers to the new company standard defaults.
        ' If the user opens an existing quote the previously selected answer will remain.
        ' DO NOT use SetQuestionAnswer since this would override the users QTS in existing quotes.
        oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers("3")
        oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers("3")
    End Sub

    Private Function CustomReorderGlass(ByVal window As Window, ByVal CurrentGlassOrder As GlassList) As Object
        'Allows the glass reorder to be customized based on the unique requirements of the glass types.

    End Function
    Private Function CustomizePreviousBars(ByVal oglass As Glass, ByVal window As Window, ByVal DefaultPrevGBs As GrilleBarList, ByVal JoineryI As JoineryInfo) As Object
        'Allows the previous bars to be customized based on the unique requirements of the glass types.

    End Function


    ''' <summary>
    ''' Shared, so it works on any AGrillePattern; GetStandardNum passes Me. It returns Nothing both
    ''' when the pattern has no property bag and when the key is absent, so callers cannot tell
    ''' those cases apart.
    ''' </summary>
    Public Shared Function GetCustomGrillePatternProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String) As Object

        If Not IsNothing(SourceGrillePattern.PropertyBag) Then
            ' The key joins the ID, the literal CustomProperty and the name with no separator. For
            ' example, ID 7 and "Standard Settings - Number Wide" give "7CustomPropertyStandard
            ' Settings - Number Wide", so properties are scoped to each pattern ID.
            Dim Value As Object = SourceGrillePattern.PropertyBag(SourceGrillePattern.ID.ToString & "CustomProperty" & PropertyName)
            If Not IsNothing(Value) Then
                Return Value
            End If
        End If
        Return Nothing
    End Function

End Class
