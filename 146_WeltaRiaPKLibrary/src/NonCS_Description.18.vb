' Builds the text of two description sections for a set of window units: grilles and mulls.
' Desc_GetGrilleData walks each window, joins the display text of its grille application answers,
' then builds a layout code for each glass grille and combines app, pattern, answers and layout
' into one clsSubDescription per grille. Desc_GetMullData gathers mulls from all four sides of
' every window, drops those already reached through earlier commons of the same parent, and writes
' one line per mull. Both append to DescGroup.SubDescList and return the DescGroup they were
' given. Text choices go through Desc_OverrideValues and Desc_OverrideSettings, using the
' overloads that match whether DescriptionClass is an additional description.
Imports WeltaRia
Imports ZALDETIA.DataAccessInterface
Imports System.Reflection

Partial Public Class NonCS_Description
	Inherits VSAPKLibrary

	'****************************
	'Section Constants
	'****************************


#Region "RenameIs"
	''' <summary>
	''' Adds one sub description per grille on each included window, keyed by the 1-based window
	''' number plus the glass layer name, and registers the questions used with the custom
	''' description list.
	''' </summary>
	Function Desc_GetGrilleData(ByVal SourceCommon As MIREVELCommon, _
		ByVal DescriptionClass As clsDescription, _
		ByVal DescGroup As clsDescriptionGroup) As clsDescriptionGroup

		' A Nothing DescriptionClass becomes an empty one so RestrictedUnits and
		' CustomDescriptionList can be read below; because the parameter is ByVal, the caller's
		' variable is not changed.
		If DescriptionClass Is Nothing Then DescriptionClass = New clsDescription
		'****************************
		'Initialization 
		'****************************
		Dim BasicString As String 'String generation variables 

		'Set the headerBackEndName
		DescGroup.HeaderBackEndName = GRILLE_SECTION_NAME

		'****************************
		'grilles
		'****************************
		Dim GrilleDetail As New Dictionary(Of String, clsSubDescription)
		Dim LineForQuestion As Integer = 1
		Dim GrilleQuestion As Question
		Dim x As Integer
		' x runs from 1 to Count and the window sits at x - 1; x also serves as the unit number
		' for sub description IDs and for the custom description helpers.
		For x = LineForQuestion To SourceCommon.Windows.Count
			Dim NewW As AWindow = DirectCast(SourceCommon.Windows(x - 1), AWindow)
			'Return if the restricted units has units and the object exist in the restricted units
			If DescriptionClass.RestrictedUnits.Count = 0 OrElse DescriptionClass.RestrictedUnits.Contains(NewW) Then
				' Windows are skipped unless both a grille application and a grille pattern are
				' set and neither displays as "None".
				If (Not IsNothing(NewW.Grilleapp) And Not IsNothing(NewW.Grillepattern)) AndAlso (Not NewW.Grilleapp.DisplayName = "None" And Not NewW.Grillepattern.DisplayName = "None") Then
					Dim GrilleAppName As String = NewW.Grilleapp.DisplayName
					Dim GrilleAnswers As String = String.Empty
					Dim GrillePatternName As String = NewW.Grillepattern.DisplayName
					' Records whether the last answer kept asked for a line break after it; the
					' next separator then becomes "," plus a new line instead of ", ".
					Dim L_bEndsLine As Boolean = False
					For Each GrilleQuestion In NewW.Grilleapp.Questions
						'use the display in CustomDescriptionList, if there is any entries there
						If DescriptionClass.CustomDescriptionList.Count > 0 Then
							' Every question of the application is registered when the custom list
							' already has entries, including hidden ones that are not displayed
							' below.
							AddQuestionToCustomDescription(DescriptionClass, DescGroup.HeaderBackEndName, NewW, GrilleQuestion, SourceCommon, x)
						End If
						'don't need to display invisible, unanswered questions
						If GrilleQuestion.Visible = True Or GrilleQuestion.CommonLogicValue = CommonLogicValues.Applicable Then
							Dim L_sAnswerDisplay As String = ""
							If DescriptionClass.IsAdditionalDescription Then
								L_sAnswerDisplay = Desc_Question_AnswerDisplay(GrilleQuestion, SourceCommon, _
								 DescGroup.HeaderBackEndName, DescriptionClass, Nothing)
							Else
								L_sAnswerDisplay = Desc_Question_AnswerDisplay(GrilleQuestion, CType(SourceCommon, VSACommon), DescGroup, Nothing)
							End If
							' An answer containing "!" is left out entirely and does not change
							' the line-break flag either.
							If InStr(L_sAnswerDisplay, "!") = 0 Then
								'if the answer contains the people viewable missing sign then we skip it from display
								'Append to the unit's grilleAnswer to get later
								If L_sAnswerDisplay IsNot Nothing Then
									' Separators go only between answers. Example with SplitLines
									' False and answers A, B, C where only A's EndsLine override
									' is TRUE: the result is "A," new line "B, C".
									If Len(GrilleAnswers) > 0 Then
										If DescGroup.SplitLines = True Then
											GrilleAnswers = GrilleAnswers & vbCrLf
										Else
											If L_bEndsLine = True Then
												GrilleAnswers = GrilleAnswers & "," & vbCrLf
											Else
												GrilleAnswers = GrilleAnswers & ", "
											End If
										End If
									End If
									GrilleAnswers = GrilleAnswers & L_sAnswerDisplay
								End If
								'Get the override value(logic name)
								If DescGroup.SplitLines = False AndAlso (Len(L_sAnswerDisplay) > 0 Or L_bEndsLine = False) Then
									If DescriptionClass.IsAdditionalDescription Then
										L_bEndsLine = CBool(Desc_OverrideValues("EndsLine", GrilleQuestion.BackendName, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
									Else
										L_bEndsLine = CBool(Desc_OverrideValues("EndsLine", GrilleQuestion.BackendName, DescGroup, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
									End If
								End If
							End If
						End If
					Next
					Dim GrilleSub As New clsSubDescription
					'Grille applications Questions(Once for the group of grilles on the window)
					Dim Grille As Glass
					For Each Grille In NewW.glass
						' With restrictions in place, a grille is kept only if some restricted
						' unit with a specified SubUnitType holds it among its glass.
						If DescriptionClass.RestrictedUnits.Count > 0 Then
							Dim L_bComponentFound As Boolean = False
							'Verify that this component has a restricted unit as a parent
							For Each aNewW As AWindow In DescriptionClass.RestrictedUnits
								'restricted unit must be window, lite, or panel, and must have this grille as a child
								If ((aNewW.SubUnitType <> SubUnitTypes.NotSpecified) AndAlso (aNewW.glass.Count > 0) AndAlso aNewW.glass.Contains(Grille)) Then
									L_bComponentFound = True
									Exit For
								End If
							Next
							If L_bComponentFound = False Then
								Continue For 'next Grille
							End If
						End If
						Dim Unit_Layer As SharedLibrary.GlassLocations = SharedLibrary.GetStandardGlassLocation(NewW, Grille)
						Dim UnitLayerName As String = System.Enum.GetName(GetType(SharedLibrary.GlassLocations), Unit_Layer)
						' An unknown glass location produces no layer suffix on the sub
						' description ID.
						If UnitLayerName = "Unknown" Then
							UnitLayerName = String.Empty
						End If
						' Collects the grille questions that fed the layout so they can be
						' registered for highlighting once the text is built.
						Dim NewKeyList As New List(Of Question)
						Dim QuestNumWide As Question = Grille.Questions(GRILLE_QUESTION_NUMBER_WIDE)
						Dim QuestNumHigh As Question = Grille.Questions(GRILLE_QUESTION_NUMBER_HIGH)
						Dim QuestNumRadius As Question = Grille.Questions(GRILLE_QUESTION_NUMBER_OF_RADIUS_BARS)
						Dim QuestNumSpokes As Question = Grille.Questions(GRILLE_QUESTION_NUMBER_OF_SPOKES)
						Dim QuestSpokeConfig As Question = Grille.Questions(GRILLE_QUESTION_SPOKE_CONFIGURATION)
						Dim QuestHorizBars As Question = Grille.Questions(GRILLE_QUESTION_HORIZONTAL_BARS)
						Dim QuestVertBars As Question = Grille.Questions(GRILLE_QUESTION_VERTICAL_BARS)
						Dim QuestDivType As Question = Grille.Questions(GRILLE_DIVISION_TYPE_QUESTION_NAME)

						' Receives four entries, for app, pattern, answers and layout, which are
						' then walked in turn to build the sub description text.
						Dim GrilleProperties As New Dictionary(Of String, String)
						' Begins as the raw pattern name; a hub type may be appended and the
						' sunburst name may become the double sunburst name further down.
						BasicString = GrillePatternName
						Dim GrillePatternDisplay As String = ""
						Dim GrilleAppDisplay As String = String.Empty
						' A layout is built only for a grille with a division type other than
						' "None"; otherwise the no-grilles text is used.
						If QuestDivType IsNot Nothing AndAlso QuestDivType.CurrentStringValue <> "None" Then
							If NewW.Grillepattern.DisplayName <> "None" Then
								' The hub type is read from the window's first glass and is
								' appended only when the radius bar count is above zero.
								Dim QuestHubType As Question = NewW.glass(0).Questions(GRILLE_QUESTION_HUB_TYPE)
								If Not IsNothing(QuestHubType) Then 'and there are radius bars
									If QuestNumRadius IsNot Nothing AndAlso QuestNumRadius.CurrentFloatValue > 0 Then
										BasicString = BasicString & GRILLE_HUB_TYPE_CONJUNCTION & QuestHubType.CurrentStringValue
									End If
								End If
							End If
							NewKeyList.Add(QuestDivType) 'Grille Division Type
							Dim NewGrilleString As String = String.Empty
							' Counts are written only when visible and above zero, yet the
							' question is added to the key list either way. Example: 3 wide and 2
							' high gives "3W2H".
							If QuestNumWide IsNot Nothing Then
								If QuestNumWide.CurrentFloatValue > 0 Then
									If QuestNumWide.Visible Then
										NewGrilleString = CStr(QuestNumWide.CurrentFloatValue) & "W"
									End If
								End If
								NewKeyList.Add(QuestNumWide) 'Grille Number Wide
							End If
							If QuestNumHigh IsNot Nothing Then
								If QuestNumHigh.CurrentFloatValue > 0 Then
									If QuestNumHigh.Visible Then
										NewGrilleString = NewGrilleString & CStr(QuestNumHigh.CurrentFloatValue) & "H"
									End If
								End If
								NewKeyList.Add(QuestNumHigh) 'Grille Number High
							End If
							' Bar position letters are added only when both bar questions exist,
							' after a space when counts were written. Example: vertical value
							' containing the left-bars text and horizontal value containing the
							' top-bars text gives "3W2H LT".
							If QuestHorizBars IsNot Nothing AndAlso QuestVertBars IsNot Nothing Then
								If NewGrilleString.Length > 0 Then
									NewGrilleString = NewGrilleString & " "
								End If
								If InStr(QuestVertBars.CurrentStringValue, GRILLE_QUESTION_VERT_BARS_LEFT_BARS) > 0 Then
									NewGrilleString = NewGrilleString & "L"
								End If
								If InStr(QuestVertBars.CurrentStringValue, GRILLE_QUESTION_VERT_BARS_RIGHT_BARS) > 0 Then
									NewGrilleString = NewGrilleString & "R"
								End If
								' A "Center" answer adds C for each of the two questions, so both
								' centred gives "CC".
								If InStr(QuestVertBars.CurrentStringValue, "Center") > 0 Then
									NewGrilleString = NewGrilleString & "C"
								End If
								If InStr(QuestHorizBars.CurrentStringValue, GRILLE_QUESTION_HORZ_BARS_TOP_BARS) > 0 Then
									NewGrilleString = NewGrilleString & "T"
								End If
								If InStr(QuestHorizBars.CurrentStringValue, GRILLE_QUESTION_HORZ_BARS_BOTTOM_BARS) > 0 Then
									NewGrilleString = NewGrilleString & "B"
								End If
								If InStr(QuestHorizBars.CurrentStringValue, "Center") > 0 Then
									NewGrilleString = NewGrilleString & "C"
								End If
							End If
							'Grille Horizontal bars
							If QuestHorizBars IsNot Nothing Then
								NewKeyList.Add(QuestHorizBars)
							End If
							'Grille Vertical bars
							If QuestVertBars IsNot Nothing Then
								NewKeyList.Add(QuestVertBars)
							End If
							'Grille Number of radius bars
							If QuestNumRadius IsNot Nothing AndAlso QuestNumRadius.Visible Then
								' Example: 2 radius bars appends "2R", and a pattern holding the
								' sunburst name becomes the double sunburst name.
								If QuestNumRadius.CurrentFloatValue > 0 Then
									NewGrilleString = NewGrilleString & QuestNumRadius.CurrentFloatValue.ToString & "R"
									If InStr(BasicString, GRILLE_SUNBURST_PATTERN_NAME) > 0 And QuestNumRadius.CurrentFloatValue = 2 Then
										BasicString = Replace(BasicString, GRILLE_SUNBURST_PATTERN_NAME, GRILLE_DOUBLE_SUNBURST_PATTERN_NAME)
									End If
								End If
								NewKeyList.Add(QuestNumRadius)
							End If
							'Grille Number of Spokes
							If QuestNumSpokes IsNot Nothing AndAlso QuestNumSpokes.Visible Then
								' A visible spoke count is appended even when it is zero, for
								' example "0S".
								NewGrilleString = NewGrilleString & QuestNumSpokes.CurrentFloatValue.ToString & "S"
								NewKeyList.Add(QuestNumSpokes)
							End If
							'Grille Spoke Configuration
							If QuestSpokeConfig IsNot Nothing AndAlso QuestSpokeConfig.Visible = True AndAlso QuestSpokeConfig.CurrentAnswer IsNot Nothing Then
								' The spoke configuration is appended after a space only when it
								' differs from the normal configuration name.
								If QuestSpokeConfig.CurrentStringValue <> GRILLE_NORMAL_SPOKE_CONFIG_NAME Then
									NewGrilleString = NewGrilleString & " " & QuestSpokeConfig.CurrentStringValue
								End If
								NewKeyList.Add(QuestSpokeConfig)
							End If
							' The app and pattern names are passed through overrides for display;
							' the raw names are restored in the dictionary later.
							If GrilleAppName.Length > 0 Then
								If DescriptionClass.IsAdditionalDescription Then
									GrilleAppDisplay = Desc_OverrideValues("GrilleAppName", GrilleAppName, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing)
								Else
									GrilleAppDisplay = Desc_OverrideValues("GrilleAppName", GrilleAppName, DescGroup, SourceCommon, Nothing)
								End If
							End If
							If BasicString.Length > 0 Then
								If DescriptionClass.IsAdditionalDescription Then
									GrillePatternDisplay = Desc_OverrideValues("GrillePatternName", BasicString, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing)
								Else
									GrillePatternDisplay = Desc_OverrideValues("GrillePatternName", BasicString, DescGroup, SourceCommon, Nothing)
								End If
							End If
							' Desc_GrilleBarLayout receives the assembled code with the grille and
							' window and its result becomes the layout text.
							NewGrilleString = Desc_GrilleBarLayout(NewGrilleString, Grille, NewW, SourceCommon)
							'**************************
							'Finished grab of data
							'**************************
							'merge to one string, first adding the different parts to a dictionary
							GrilleProperties.Add("GrilleApp", GrilleAppDisplay)
							GrilleProperties.Add("GrillePattern", GrillePatternDisplay)
							GrilleProperties.Add(GrilleInfoQAKey, GrilleAnswers)
							GrilleProperties.Add("GrilleLayout", NewGrilleString)
							'Now combine the parts into the string, adding commas where needed
							GrilleSub = New clsSubDescription
							' Works like L_bEndsLine but across the four properties; the answers
							' entry reuses the flag left by the last answer, and the layout entry
							' leaves the flag as it was.
							Dim L_bPropEndsLine As Boolean = False
							For Each GrilleKeyString As KeyValuePair(Of String, String) In GrilleProperties
								Dim sGrillProp As String = GrilleKeyString.Value
								' Blank properties add neither text nor a separator.
								If sGrillProp IsNot Nothing AndAlso sGrillProp.Trim.Length > 0 Then
									'Add separation between items
									If GrilleSub.Desc IsNot Nothing AndAlso GrilleSub.Desc.Length > 0 Then
										If DescGroup.SplitLines = True Then
											GrilleSub.Desc &= vbCrLf
										Else
											If L_bPropEndsLine = True Then
												GrilleSub.Desc &= "," & vbCrLf
											Else
												GrilleSub.Desc &= ", "
											End If
										End If
									End If
									'Add the text
									GrilleSub.Desc &= sGrillProp
								End If
								'Get the override value(logic name)
								If DescGroup.SplitLines = False AndAlso (sGrillProp.Length > 0 Or L_bPropEndsLine = False) Then
									Select GrilleKeyString.Key
										Case "GrilleApp"
											If DescriptionClass.IsAdditionalDescription Then
												L_bPropEndsLine = CBool(Desc_OverrideValues("EndsLine", NewW.Grilleapp.DisplayName, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
											Else
												L_bPropEndsLine = CBool(Desc_OverrideValues("EndsLine", NewW.Grilleapp.DisplayName, DescGroup, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
											End If
										Case "GrillePattern"
											If DescriptionClass.IsAdditionalDescription Then
												L_bPropEndsLine = CBool(Desc_OverrideValues("EndsLine", BasicString, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
											Else
												L_bPropEndsLine = CBool(Desc_OverrideValues("EndsLine", BasicString, DescGroup, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
											End If
										Case GrilleInfoQAKey
											L_bPropEndsLine = L_bEndsLine
									End Select
								End If
							Next
							' After the text is built, the dictionary gets the raw app name and
							' the pattern string before overrides, and is passed on with the unit
							' number and layer name.
							GrilleProperties.Item("GrilleApp") = GrilleAppName
							GrilleProperties.Item("GrillePattern") = BasicString
							'Add the grille questions to the Group for the Highlighting Code.
							For Each L_qAssociatedQuestion As Question In NewKeyList
								AddQuestionToCustomDescription(DescriptionClass, GRILLE_SECTION_NAME, NewW, L_qAssociatedQuestion, SourceCommon, x)
							Next
							AddGrilleDataToCustomDescription(DescriptionClass, NewW, SourceCommon, GrilleProperties, x, UnitLayerName)
						Else
							'Grille applications, no grilles
							GrilleSub = New clsSubDescription
							' A grille with no division type gets the text built for "None" by
							' Desc_NoGrillesDescription.
							GrilleSub.Desc = Desc_NoGrillesDescription("None", Grille, NewW, SourceCommon)
						End If
						' Example: window 2 on a glass whose layer name is L gets ID and
						' Unique_IDs "2 L"; without a layer name both are "2". Two grilles on one
						' window with the same layer get the same ID.
						GrilleSub.ID = x.ToString
						GrilleSub.Unique_IDs = x.ToString
						If Len(UnitLayerName) > 0 Then
							GrilleSub.ID &= " " & UnitLayerName
							GrilleSub.Unique_IDs = GrilleSub.ID
						End If
						DescGroup.SubDescList.Add(GrilleSub)
					Next	'End Grille Loop
				End If	'End Grille Check
			End If	'End IF statement for unit check
		Next 'End window loop
		Return DescGroup
	End Function
#End Region
#Region "mullstates"
	''' <summary>
	''' Adds one sub description per distinct mull on the windows, numbered from 1, whose text is
	''' built from the parts switched on by the override settings.
	''' </summary>
	Function Desc_GetMullData(ByVal SourceCommon As MIREVELCommon, _
		ByVal DescriptionClass As clsDescription, _
		ByVal DescGroup As clsDescriptionGroup) As clsDescriptionGroup

		'****************************
		'Initialization 
		'****************************

		'Set the headerBackEndName
		DescGroup.HeaderBackEndName = MULL_SECTION_NAME
		DescGroup.LocationPrefix = MULL_SECTION_NAME
		' Each mull keeps its own line even when two mulls produce the same text.
		DescGroup.RemoveDuplicates = False
		' False when DescriptionClass is Nothing, so the group-based override overloads are used
		' then.
		Dim IsAdditionalDescription As Boolean = False
		If DescriptionClass IsNot Nothing AndAlso DescriptionClass.IsAdditionalDescription = True Then
			IsAdditionalDescription = True
		End If
		'*****************************************************
		'get adjacent unit Mulls
		'this code builds a list of mulls on adjacent units
		'so we don't get duplicates when looking at mulls on
		'the selected unit
		'*****************************************************
		Dim L_mlAlreadyProcessedMullList As New MullList
		' Walks the parent's commons in order and stops on reaching SourceCommon, so only mulls of
		' commons listed before it are excluded below; if SourceCommon is not in the list, every
		' common is collected.
		For Each L_vsaAdjacentCommon As MIREVELCommon In SourceCommon.WindowSets(0).ParentCommon
			'We don't want to include ones selected in this method.
			If L_vsaAdjacentCommon Is SourceCommon Then
				Exit For
			End If
			For Each L_awAdjacentWindow As AWindow In L_vsaAdjacentCommon.Windows
				'don't include duplicates
				L_mlAlreadyProcessedMullList.AddRangeUnique(L_awAdjacentWindow.LeftMulls)
				L_mlAlreadyProcessedMullList.AddRangeUnique(L_awAdjacentWindow.RightMulls)
				L_mlAlreadyProcessedMullList.AddRangeUnique(L_awAdjacentWindow.TopMulls)
				L_mlAlreadyProcessedMullList.AddRangeUnique(L_awAdjacentWindow.BottomMulls)
			Next
		Next

		'****************************
		'Grab all mulls
		'****************************
		Dim MullList As New MullList
		'1) Add all of the mulls to the list
		For Each L_awWindow As AWindow In SourceCommon.Windows
			' AddUnique keeps a mull shared by two windows of this unit, such as one window's
			' right mull and the next one's left mull, from being listed twice.
			For Each aMull As Mull In L_awWindow.LeftMulls
				If L_mlAlreadyProcessedMullList.Contains(aMull) = False Then
					MullList.AddUnique(aMull)
				End If
			Next
			For Each aMull As Mull In L_awWindow.RightMulls
				If L_mlAlreadyProcessedMullList.Contains(aMull) = False Then
					MullList.AddUnique(aMull)
				End If
			Next
			For Each aMull As Mull In L_awWindow.TopMulls
				If L_mlAlreadyProcessedMullList.Contains(aMull) = False Then
					MullList.AddUnique(aMull)
				End If
			Next
			For Each aMull As Mull In L_awWindow.BottomMulls
				If L_mlAlreadyProcessedMullList.Contains(aMull) = False Then
					MullList.AddUnique(aMull)
				End If
			Next
		Next

		'2) Group All mulls into the descriptions

		Dim intMullCount As Integer = 0
		For Each L_MullRow As Mull In MullList
			' Counted before the text is checked, so a mull that yields no text still uses a
			' number and later IDs skip it.
			intMullCount += 1
			Dim StringDescription As New Text.StringBuilder
			Dim StringName As String

			' Defaults when no override applies: orientation on, type on, option off, size on.
			If Desc_OverrideSettings("IncludeMullOrientation", True, MULL_SECTION_NAME, DescriptionClass, SourceCommon) Then
				StringDescription.Append(L_MullRow.MullOrientation.ToString)
			End If
			If Desc_OverrideSettings("IncludeMullType", True, MULL_SECTION_NAME, DescriptionClass, SourceCommon) Then
				' "Mull" is removed from the type's enum name before the override, and spaces are
				' then put between upper-case segments of the result.
				StringName = Replace(L_MullRow.MullType.ToString, "Mull", "")
				If IsAdditionalDescription = True Then
					StringName = Desc_OverrideValues("MullTypes", StringName, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, L_MullRow)
				Else
					StringName = Desc_OverrideValues("MullTypes", StringName, DescGroup, SourceCommon, L_MullRow)
				End If
				If StringDescription.Length > 0 Then
					StringDescription.Append(" ")
				End If
				StringDescription.Append(AddSpacesBetweenUCaseSegments(StringName))
			End If
			If Desc_OverrideSettings("IncludeMullOption", False, MULL_SECTION_NAME, DescriptionClass, SourceCommon) Then
				StringName = String.Empty
				Dim L_moMullOption As MullOption
				L_moMullOption = L_MullRow.SelectedMullOption
				If L_moMullOption IsNot Nothing Then
					' The option override always uses the section-name overload, whether or not
					' this is an additional description.
					StringName = Desc_OverrideValues("MullOptionDisplay", L_moMullOption.DisplayName, MULL_SECTION_NAME, DescriptionClass, SourceCommon, L_MullRow)
					If StringDescription.Length > 0 Then
						StringDescription.Append(", ")
					End If
					StringDescription.Append(StringName)
				End If
			End If
			If Desc_OverrideSettings("IncludeMullSize", True, MULL_SECTION_NAME, DescriptionClass, SourceCommon) Then
				Dim L_sWidth As String = String.Empty
				Dim L_sLength As String = String.Empty
				' Thickness and length come from opposite dimensions by orientation. Example: a
				' vertical mull with Width 60 and Height 2 gives "2" plus the thickness suffix and
				' "60" plus the length suffix. Any other orientation leaves only the suffixes.
				Select Case L_MullRow.MullOrientation
					Case MullOrientations.Vertical
						L_sLength = L_MullRow.Width.ToString
						L_sWidth = L_MullRow.Height.ToString
					Case MullOrientations.Horizontal
						L_sLength = L_MullRow.Height.ToString
						L_sWidth = L_MullRow.Width.ToString
				End Select
				L_sWidth = L_sWidth & MULL_THICKNESS_SUFFIX '" thick"
				L_sLength = L_sLength & MULL_LENGTH_SUFFIX '" length"

				Dim l_sMullValueType As String = String.Empty
				If IsAdditionalDescription = True Then
					l_sMullValueType = Desc_OverrideValues("MullValueType", "Default", DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, L_MullRow)
				Else
					l_sMullValueType = Desc_OverrideValues("MullValueType", "Default", DescGroup, SourceCommon, L_MullRow)
				End If

				' When the override returns "MullAnswer" and the mull has a visible current
				' answer, the thickness text is replaced by the override of that answer's backend
				' name; any other value keeps the measured thickness.
				Select Case l_sMullValueType
					Case "MullAnswer"
						If L_MullRow.CurrentAnswer IsNot Nothing AndAlso L_MullRow.CurrentAnswer.Visible = True Then
							Dim Ans As String = L_MullRow.CurrentAnswer.DisplayName
							Ans = L_MullRow.CurrentAnswer.BackendName
							If IsAdditionalDescription = True Then
								L_sWidth = Desc_OverrideValues("MullAnswerName", Ans, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, L_MullRow)
							Else
								L_sWidth = Desc_OverrideValues("MullAnswerName", Ans, DescGroup, SourceCommon, L_MullRow)
							End If
						End If
				End Select
				If StringDescription.Length > 0 Then
					StringDescription.Append(" ")
				End If
				StringDescription.Append(L_sWidth & ", " & L_sLength)
			End If
			' A mull whose enabled parts all came out empty adds no entry.
			If StringDescription.Length > 0 Then
				'****************************
				' Merge and assign to output var
				'****************************
				Dim FinalInfo As New clsSubDescription
				FinalInfo.Desc = StringDescription.ToString
				FinalInfo.ID = intMullCount.ToString
				FinalInfo.Unique_IDs = intMullCount.ToString
				DescGroup.SubDescList.Add(FinalInfo)
			End If
		Next
		Return DescGroup
	End Function
#End Region

End Class
