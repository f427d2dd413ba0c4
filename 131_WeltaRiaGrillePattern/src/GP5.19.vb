Imports WeltaRia
Partial Public Class GP5
	Inherits clsGrillePattern
	Structure AnswerStructure
		Dim Name As String
		Dim Visible As Boolean
		Dim FloatValue As Single
	End Structure
	Structure QtsQuestionList
		Dim alQTS As ArrayList 'this array list holds QUESTIONSTRUCTURE variables
	End Structure
	Structure QuestionStructure
		Dim Name As String
		Dim QuestionType As QuestionTypes
		Dim Visible As Boolean
		Dim Answers As ArrayList 'this holds AnswerStructure variables
	End Structure
#Region " Grille Pattern Template (Do not edit these variables. All information is stored in these variables.) "
	Structure LadderSegs
		Dim LadderCount As Integer
		Dim Head As Integer
		Dim LeftSide As Integer
		Dim RightSide As Integer
		Dim Sill As Integer
	End Structure
	Private Function GetStandardNum(ByVal GlassNum As Integer, ByRef StdNumWide As Integer(), ByRef StdNumHigh As Integer(), ByRef LadderCount As LadderSegs, ByRef HorizontalBars As String, ByRef VerticalBars As String) As Boolean
		ReDim StdNumWide(0)
		ReDim StdNumHigh(0)
		Dim q As Question
		Dim qg As QuestionGroup
		Dim Value As String
		Dim Values() As String
		If Not (window.ProductType.ToString.Contains("Sliding")) Then 'NOT SLIDING DOORS RETRIEVE GLASS SIZE AND GET THE NUMBER OF BARS IT SHOULD HAVE FROM THE SASHSTANDARDS TABLE
			qg = window.QuestionGroups("Door Panel")
			If Not (qg Is Nothing) Then
				q = qg.Questions("Glass Size")
			End If
			If Not (q Is Nothing) AndAlso q.Visible Then
				Value = q.CurrentAnswerBackendName
			End If
			If (Len(Value) = 0) Then
				qg = window.QuestionGroups("Sidelite Panel")
				q = Nothing
				If Not (qg Is Nothing) Then
					q = qg.Questions("Sidelite Glass Size")
				End If
				If Not (q Is Nothing) AndAlso q.Visible Then
					Value = q.CurrentAnswerBackendName
				End If
			End If
			If Len(Value) > 0 Then
				Dim TestValue As String = window.LookupAttribute("198", "Valancia", Value, "-")
				If Len(TestValue) > 0 Then
					Values = Split(TestValue, "x")
					If Values.Length = 2 Then
						glass(GlassNum).Questions("Grille Division Type").Answers("Typical").Visible = True
						If IsNumeric(Trim(Values(0))) Then
							StdNumWide(0) = CType(Trim(Values(0)), Single)
						End If
						If IsNumeric(Trim(Values(1))) Then
							StdNumHigh(0) = CType(Trim(Values(1)), Single)
						End If
					End If
				End If
			End If
		Else 'THIS IS FOR SLIDING DOORS
			StdNumWide(0) = 3
			If window.BaseProductType = ProductTypes.SlidingPatioDoor AndAlso Not window.Dimensions("Frame Width") Is Nothing Then
				'TEST the FRAME WIDTH to see if the bars are to be 4 wide or 3 wide.
				Dim dblFrameWidth As Single = 0.0
				Select Case window.SeriesId
					Case 18
						dblFrameWidth = 83.125
					Case Else
						dblFrameWidth = 83.375
				End Select
				If window.Dimensions("Frame Width").Value > dblFrameWidth Then
					StdNumWide(0) = 4
				End If
			End If
			StdNumHigh(0) = 2
		End If
		If StdNumWide(0) >= 1 And StdNumHigh(0) >= 1 Then Return True
		Return False
	End Function
	Enum LadderType
		Ladder
		TopOnly
		Empress
		Frank
		Inverted
		UpperSashPrairie
		NewEngland
		TopOnly_Prairie
	End Enum
	Enum DivisionType
		Equal_Daylights
		Equal_CenterLines
		Prairie
	End Enum
	Enum StandardPrairieOptions
		Prairie
		Perimeter
	End Enum
	Enum FLWType
		LitePattern13 = 1
		LitePattern14 = 2
	End Enum
	Enum OctagonDivisionType
		FollowDivisionType
		ThreeDivsionToCorners
		DivisionFromCorners
	End Enum
	Enum DivisionStartPointEnum
		Daylight_Opening
		Glass
		Frame = 5
	End Enum
	Enum InternalStartPointEnum
		Daylight_Opening = 5
		Glass = 0
	End Enum
	Enum WideHighReference
		Daylight_Opening
		Number_Of_Bars
	End Enum
	Enum CheckRailSetups
		Horizontal
		SelectperBar
	End Enum
	Structure SurroundSettings
		Dim HasSurround As Boolean
		Dim SurroundSillOffsetfromDLO As Single
		Dim SurroundSideOffsetfromDLO As Single
		Dim SurroundHeadOffsetfromDLO As Single
		Dim SurroundSillWidth As Single
		Dim SurroundSideWidth As Single
		Dim SurroundHeadWidth As Single
        Dim StartPoint As DivisionStartPointEnum
	End Structure
	Enum Prairie_Craftsman_StartEndPoints
		OutsideUnit_CenterOfBar
		DaylightOpening_DaylightOpening = 5
		DaylightOpening_CenterOfBar = 10
		ActualGlass_CenterOfBar = 15
	End Enum
	Enum CustomSpecifyDirections
		LeftToRight_BottomToTop_Only
		LeftToRight_TopToBottom_Only
		All
	End Enum
	Enum CenterValidTypes
		Always = 1
		Only_When_Both_are_Not = 5
	End Enum
	Enum RoundTypes
		None
		DecimalPlaces = 5
		Tolerance = 10
	End Enum
	Enum RoundEnum
		RoundAllValues
		OnlyRoundUnchangedValues
		NoRound
	End Enum
	Structure TDLSettingsStructure
		Dim HasTDLGlass As Boolean
		Dim TDLGlassOffsetfromGlass As Single
		Dim TDLGlassOffsetfromCLGrille As Single
	End Structure
	Structure baseGrilleStructure 'alignment common to all grilles (interior, exterior, and internal grilles)
		Dim DrawGrilleBars As Boolean
		Dim BarThickness As Single
		Dim CheckRailBarThickness As Single
		Dim DrawToCutLength As Boolean
		Dim CopingOffset As Single 'special property that can be added to the joinery to "extend" or "contract" the offset from the glass global property is being added to it to 5 input items
		Dim CopingOffsetSide As Single
		Dim CopingOffsetSill As Single
		Dim CopingOffsetHead As Single
		Dim CopingStartPoint As DivisionStartPointEnum
		Dim Glass As Glass
		Dim GBList As GrilleBarList
		Dim SurroundSettings As SurroundSettings
	End Structure
	Structure JoineryInfo
		Dim AllDOsSame As Boolean
		Dim DoSizing As Boolean
		Dim StandardType As StandardPrairieOptions
		Dim DivisionType As DivisionType
        Dim DivisionStartPoint As DivisionStartPointEnum
		Dim OctagonDivision As OctagonDivisionType
        Dim EqualDivisionBarThickness As Single
		Dim InternalBarThickness As Single
		Dim InternalBarThickness_WideCheckRail As Single 'need this thickness for the c.rail in the wide pattern
        Dim InternalDrawn2InsideSpacer As Boolean
        Dim InternalInsideSpacerOffset As Single
		Dim InternalSpacerOffsetPoint As InternalStartPointEnum 'specifies whether the inputed offsets for the internal grill is calculated from the Daylght opening(with an approppriate spacer to offset) or to the galss (no spacer is needed)
		Dim ExteriorGrilles As baseGrilleStructure
		Dim InteriorGrilles As baseGrilleStructure
		Dim InternalGrilles As baseGrilleStructure
		Dim CraftsmanCheckRail As Boolean 'add external grilles only for b/b dimension of bars
		Dim CraftsmanCheckRailThickness As Single
		Dim CheckRailSetup As CheckRailSetups
		Dim LadderType As LadderType
		Dim FrankType As FLWType
		Dim Prairie_Craftsman_Size As Single 'specifies how many inches from the ladder location (or from the dl if there is not lader) for the prairie bar of the top and bottom sash
		Dim StandardCheckrailSpace As Single
        Dim Prairie_Craftsman_StartEndPoint As Prairie_Craftsman_StartEndPoints
        Dim CraftsmanMiddle As Boolean
		Dim NumberWideReference As WideHighReference
		Dim NumberHighReference As WideHighReference
		Dim LightSpeedHeightOffset As Single
		Dim LightSpeedWidthOffset As Single
		Dim SurroundSettings As SurroundSettings
		Dim CustomSpecifyValid As Boolean
		Dim AlwaysUseCustomSpecify As Boolean
		Dim CustomSpecifyRounding As RoundEnum 'specifies how the glass sizes will be rounded when using the custom spec option
		Dim CustomSpecifyDirectionApplicable As CustomSpecifyDirections
		Dim CenterValid As CenterValidTypes
        Dim ReorderGlass As Boolean
        Dim ShowCornerDLO As Boolean
		Dim ValidateCorner As Boolean 'specifies if the corner validation will run
		Dim MinPrairieCraftsmanSize As Single
		Dim MinCenterHorizontalDLO As Single
		Dim MinCenterVerticalDLO As Single
		Dim MinGrilleBarSpacing As Single
		Dim MinDLODistance As Single
		Dim MaxGrilleBarSpacingLimitationValue As Single
		Dim RoundBarXLocationsfromGlass As Boolean
		Dim RoundBarYLocationsfromGlass As Boolean
		Dim RoundBarLocationsTolerance As Single
        Dim RoundCornerDLO As RoundTypes
		Dim RoundCornerDLOTol As Single
		Dim PerimeterValid As Boolean
		Dim TDLSettings As TDLSettingsStructure
		Dim CheckrailThickness As Single
		Dim HasCheckrail As Boolean
		Dim InternalBarThickness_Checkrail As Single
	End Structure
    Enum ConstructionType
        Miter
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum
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
    Structure RadiusBox
        Dim StartPoint As Point
        Dim EndPoint As Point
    End Structure
    Structure CompSegment
        Dim SegList As SegmentList 'holds the segment
        Dim Seg As ISegment
        Dim Orientation As CSOrientation
        Dim LineSeg As LineSegment 'specifies info for constructing linear options
        Dim RadSeg As RadiusSegment 'specifies info for constructing radius segments which have lab scrips, points, and involved equation
        Dim JoineryStartAngle As Double
        Dim JoineryEndAngle As Double
        Dim StartCutAngle As Double
        Dim EndCutAngle As Double
        Dim StartPoint As Point
        Dim EndPoint As Point
        Dim CompLength As Double
        Dim OSRadius As Single
        Dim ISRadius As Single
        Dim RadiusStartAngle As Double 'used to mathematically find radius for polygrilles that are rad, stored in general, so mathematical solution to solving relationship can be performed for radgrilles
        Dim RadiusEndAngle As Double 'used to mathematically find radius for polygrilles that are rad, stored in general, so mathematical solution to solving relationship can be performed for radgrilles
        Dim RadiusSweepAngle As Double 'used to mathematically find radius for polygrilles that are rad, stored in general, so mathematical solution to solving relationship can be performed for radgrilles
        Dim OAWidth As Single
        Dim OAHeight As Single
        Dim OAStartX As Single
        Dim OAStartY As Single
        Dim RadiusBox As RadiusBox
    End Structure
    Structure CompSettings
        Dim SillO As Single 'these are the dimensions from the exterior of the unit to the glass
        Dim SideO As Single 'these are the dimensions from the exterior of the unit to the glass
        Dim LeftSideO As Single 'these are the dimensions from the exterior of the unit to the glass
        Dim RightSideO As Single 'these are the dimensions from the exterior of the unit to the glass
        Dim HeadO As Single 'these are the dimensions from the exterior of the unit to the glass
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
#End Region
#Region " Grille Pattern Customization Region (Edit the Grille Pattern as needed) "
    Private Function GetJoineryType(ByVal oGlassRef As Glass) As JoineryInfo
        Dim joinery = New JoineryInfo
        joinery.LadderType = LadderType.TopOnly
        joinery.DivisionType = DivisionType.Prairie
        joinery.Prairie_Craftsman_Size = 12.146
        joinery.NumberHighReference = WideHighReference.Daylight_Opening
        joinery.Prairie_Craftsman_StartEndPoint = Prairie_Craftsman_StartEndPoints.ActualGlass_CenterOfBar
        If Not oGlassRef Is Nothing Then
            oGlassRef.Questions("Number High").Answers("2").Visible = True
        End If
        Return joinery
    End Function

    Private Sub ValidateGAIandGlass(ByRef Valid As Boolean())
    End Sub

    Private Sub SetCompanyDefaults(ByVal oGlass As Glass)
        oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers("2")
    End Sub
    Private Function CustomReorderGlass(ByVal window As Window, ByVal CurrentGlassOrder As GlassList)
    End Function
#End Region
    Private Function CustomizePreviousBars(ByVal oglass As Glass, ByVal window As Window, ByVal DefaultPrevGBs As GrilleBarList, ByVal JoineryI As JoineryInfo)
    End Function
    Private Function GetCompanyMinMaximums(ByVal oGlass As Glass, ByVal sMinWide As Single, ByVal sMaxWide As Single, ByVal sMinHigh As Single, ByVal sMaxHigh As Single)
    End Function
End Class
