Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia
Imports ZALDETIA.PerformanceRatings.Interfaces
Imports DP = ZALDETIA.PerformanceRatings.Interfaces.DesignPressureInterfaces

Partial Public Class NonCS_WindowQuestionFiltering
	Inherits VSAPKLibrary

#Region "Actual/Design Pressure"
	''' <summary>
	''' Picks the first looked-up rating rule whose requirements are all met and writes its values
	''' to the unit, or writes -1 values when no rule matches or the lookup is skipped.
	''' </summary>
	Public Overridable Sub CalculateActualRating(ByVal SourceWindow As AWindow)
		'The rules for applying rating rules to window questions are mostly the same as for filtering questions. 
		'There are 3 requirements for applying a rating rule to a window question which all need to be true in order to add the rating rule attributes to the unit:
		' 1. RatingGroupName must match
		' 2. Triggering question from the RatingRuleRequirement table for the requirement must have an ImportValue returned by the Aperture PL/SQL call the same as the ImportValue from the RatingRuleRequirement.
		' 3. In Paradigm, the triggering questions "Import Col" must match the Aperture ReturnCol results for the triggering question.
		'The rating values (Positive Design Pressure Rating, Negative Design Pressure Rating, Overall Design Pressure Rating, and Description) are added for the first applicable rating rule that has all of its requirements met. "Applicable" requires that the Rating Group Name and the PL/SQL ImportValue matches for all question conditions in the requirement set for the individual rule. The Description field will typically specify the Rating Performance Grade level.
		'Rating rules with no requirements should always be listed last in order to accommodate other general default rules that apply to a wider range of window. If several rating rules have no requirements then the one with the best rating values will be the one that is used.   
		FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceVerbose, "Start Standard", SourceWindow, "CalculateActualRating")
		Dim rsltRule As RatingRule
		Dim DPRecGrp As RatingRuleCollection = New RatingRuleCollection
		Dim RequirementValuesQL As QuestionList
		Dim allRequirementsMet As Boolean = False
		rsltRule = Nothing

		Dim unitRatingSettings As RatingRuleLookupSettings = GetRatingLookupSettings(SourceWindow, False)
		' Both RatingType and RatingGroupName are needed for the lookup. If either is empty,
		' DPRecGrp stays an empty collection and the unit gets the -1 values below.
		If String.IsNullOrEmpty(unitRatingSettings.RatingType) = False AndAlso String.IsNullOrEmpty(unitRatingSettings.RatingGroupName) = False Then
			DPRecGrp = LookupRatingRecords(unitRatingSettings)

			''Debugging info:
			FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceVerbose, "Lookup performed with settings:{0}{1}", New Object() {vbNewLine, unitRatingSettings}, "CalculateActualRating")
			If DPRecGrp Is Nothing Then
				FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceInfo, "Lookup returned nothing.", "CalculateActualRating")
			Else
				FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceInfo, "Lookup returned {0} rows.", New Object() {DPRecGrp.Count}, "CalculateActualRating")
			End If
		Else
			FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceWarning, "Lookup was skipped.", "CalculateActualRating")
			If String.IsNullOrEmpty(unitRatingSettings.RatingType) Then
				FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceWarning, "RatingType is required for lookup. QG: '{0}' Q: '{1}'", New Object() {"Unit Type", "Rating Type"}, "CalculateActualRating")
			End If
			If String.IsNullOrEmpty(unitRatingSettings.RatingGroupName) Then
				FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceWarning, "RatingGroupName is required for lookup. QG: '{0}' Q: '{1}'", New Object() {"Unit Type", "DP Rule ID"}, "CalculateActualRating")
			End If
		End If

		If DPRecGrp IsNot Nothing AndAlso DPRecGrp.Count > 0 Then
			' This runs before matching, so the questions of every looked-up rule are marked for
			' display, not only those of the rule that wins.
			SetRatingAttributeDisplayProperties(SourceWindow, DPRecGrp)

			' DPRecGrp from the database lookup is ordered with the intent that 
			' the first rating record with requirements that are met becomes that 
			' unit rating record.  As of 12/17/09
			For Each rsltRule In DPRecGrp
				' This is reset for each rule, so only the last rule tried decides the result. A
				' rule with no requirements passes at once.
				allRequirementsMet = True

				For Each eachReq As RatingRuleRequirement In rsltRule.RatingRuleRequirements
					'check to see if questions match
					RequirementValuesQL = FindRatingRequirementQuestion(SourceWindow, eachReq)

					' A requirement whose question list comes back as Nothing is skipped. It does
					' not block the rule.
					If RequirementValuesQL IsNot Nothing Then
						If Not IsRatingRequirementApplied(SourceWindow, rsltRule, eachReq, RequirementValuesQL) Then
							allRequirementsMet = False
							Exit For
						End If
					End If
				Next

				' The first rule that matches wins, so the database row order decides priority.
				If allRequirementsMet Then Exit For
			Next

			' This also fires when DPRecGrp is empty, because allRequirementsMet then never leaves
			' False.
			FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceWarning AndAlso allRequirementsMet = False, "There are no results with valid requirements", "CalculateActualRating")
		End If

		'This is for debugging purposes
		FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceInfo AndAlso allRequirementsMet = True, "DP Record Result:{0}{1}", New Object() {vbNewLine, rsltRule}, "CalculateActualRating")

		' This is called on every path, so values left from an earlier calculation are overwritten
		' with -1 when nothing matches.
		SetCalculatedRatingValues(SourceWindow, rsltRule, allRequirementsMet)
		FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceVerbose, "End Standard", SourceWindow, "CalculateActualRating")
	End Sub

	''' <summary>
	''' Without a matched rule, every number is written as -1 and the text fields as empty. These
	''' are the same values used when the lookup is skipped.
	''' </summary>
	Public Overridable Sub SetCalculatedRatingValues(ByVal sourceWindow As AWindow, ByVal CurrentRatingRule As RatingRule, ByVal AllRequirementsMet As Boolean)
		If sourceWindow Is Nothing Then Exit Sub
		Dim DPPositive As Single = -1
		Dim DPNegative As Single = -1
		Dim DPRating As Single = -1
		Dim MetricDPPositive As Single = -1
		Dim MetricDPNegative As Single = -1
		Dim MetricDPRating As Single = -1
		Dim RatingDescription As String = String.Empty
		Dim ExtraFieldValue As String = String.Empty
		' After a loop with no match, CurrentRatingRule can still hold the last rule tried. That
		' is why the flag has to be checked as well.
		If AllRequirementsMet AndAlso CurrentRatingRule IsNot Nothing Then
			DPPositive = CurrentRatingRule.PositiveRatingValue
			DPNegative = CurrentRatingRule.NegativeRatingValue
			DPRating = CurrentRatingRule.OverallRatingValue
			MetricDPPositive = CurrentRatingRule.MetricPositiveRatingValue
			MetricDPNegative = CurrentRatingRule.MetricNegativeRatingValue
			MetricDPRating = CurrentRatingRule.MetricOverallRatingValue
			RatingDescription = CurrentRatingRule.DescriptionText
			ExtraFieldValue = CurrentRatingRule.ExtrField
		End If

		Dim QuestionsQG As QuestionGroup = sourceWindow.QuestionGroups("Unit Type")
		If QuestionsQG IsNot Nothing Then
			Dim Quest As Question

			Quest = QuestionsQG.Questions("Calculated Overall Rating")
			If Quest IsNot Nothing Then Quest.SetCurrentFloatValueAndAnsweredBy(DPRating, AnsweredBy.Vsa)

			Quest = QuestionsQG.Questions("Calculated Positive DP Rating")
			If Quest IsNot Nothing Then Quest.SetCurrentFloatValueAndAnsweredBy(DPPositive, AnsweredBy.Vsa)

			Quest = QuestionsQG.Questions("Calculated Negative DP Rating")
			If Quest IsNot Nothing Then Quest.SetCurrentFloatValueAndAnsweredBy(DPNegative, AnsweredBy.Vsa)

			Quest = QuestionsQG.Questions("Description Text")
			If Quest IsNot Nothing Then Quest.SetCurrentStringValueAndAnsweredBy(RatingDescription, AnsweredBy.Vsa)

			Quest = QuestionsQG.Questions("Calculated Metric Overall Rating")
			If Quest IsNot Nothing Then Quest.SetCurrentFloatValueAndAnsweredBy(MetricDPRating, AnsweredBy.Vsa)

			Quest = QuestionsQG.Questions("Calculated Metric Positive DP Rating")
			If Quest IsNot Nothing Then Quest.SetCurrentFloatValueAndAnsweredBy(MetricDPPositive, AnsweredBy.Vsa)

			Quest = QuestionsQG.Questions("Calculated Metric Negative DP Rating")
			If Quest IsNot Nothing Then Quest.SetCurrentFloatValueAndAnsweredBy(MetricDPNegative, AnsweredBy.Vsa)

			SetCalculatedRatingExtraFieldValue(ExtraFieldValue, QuestionsQG.Questions("Rating Extra Field"))
		End If

		' This runs even when the "Unit Type" group is missing. Only the positive and negative
		' values reach the rating store, while the overall and metric values go only to questions.
		UpdateWindowPerformanceRatingDPValues(sourceWindow, DPPositive, DPNegative)

	End Sub

	Public Overridable Sub SetCalculatedRatingExtraFieldValue(ByVal extraFieldValue As String, ByVal extraFieldQuestion As Question)
		If extraFieldQuestion Is Nothing Then Exit Sub
		extraFieldQuestion.SetCurrentStringValueAndAnsweredBy(extraFieldValue, AnsweredBy.Vsa)
	End Sub

	' Hard-coded editing of special fields that will be adjusted to display in the report/grid
	Public Overridable Sub SetRatingAttributeDisplayProperties(ByVal SourceWindow As AWindow, ByVal AllApplicableRatingRules As RatingRuleCollection)
		Dim DPRec As RatingRule = Nothing

		' This only ever sets the flag to True and never clears it, so marks from earlier
		' calculations stay.
		For Each DPRec In AllApplicableRatingRules
			For Each eachReq As RatingRuleRequirement In DPRec.RatingRuleRequirements
				'check to see if questions match
				Dim RequirementValuesQL As QuestionList = FindRatingRequirementQuestion(SourceWindow, eachReq)
				If RequirementValuesQL IsNot Nothing Then
					For Each rqQuest As Question In RequirementValuesQL
						rqQuest.IncludeInAttributeDisplay = True
					Next
				End If
			Next
		Next
	End Sub

	Private Function LookupRatingRecords(ByVal UnitRatingSettings As RatingRuleLookupSettings) As RatingRuleCollection
		' The cache key joins seven settings with "::". For example, 50, -50, 50, "G", "DP", 36
		' and 60 give "50::-50::50::G::DP::36::60". Two units that differ in any of the seven get
		' separate lookups.
		Dim Key As String = UnitRatingSettings.MinimumOverallRating & "::" & UnitRatingSettings.MinimumNegativeRating & "::" & UnitRatingSettings.MinimumPositiveRating & "::" & UnitRatingSettings.RatingGroupName & "::" & UnitRatingSettings.RatingType & "::" & UnitRatingSettings.UnitWidth & "::" & UnitRatingSettings.UnitHeight

		If PropertyBag.ContainsKey(Key) Then
			' TryCast gives Nothing if something other than a RatingRuleCollection was stored
			' under this key.
			Return TryCast(PropertyBag(Key), RatingRuleCollection)
		End If

		Dim result As RatingRuleCollection = RatingHelperRoutines.LookupRatingRecords(UnitRatingSettings)

		' A Nothing result is cached as well, so the lookup is not repeated for this key while
		' PropertyBag holds it.
		PropertyBag.Add(Key, result)

		Return result
	End Function

	Public Overridable Function IsRatingRequirementApplied(ByVal SourceWindow As AWindow, ByVal RatingRule As RatingRule, _
			ByVal RuleRequirement As RatingRuleRequirement, ByVal RequiredQuestionList As QuestionList) _
			As Boolean
		Dim result As Boolean = True
		' An empty question list is only traced. The loop does not run, so the requirement counts
		' as met.
		FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceWarning AndAlso RequiredQuestionList.Count = 0, "Requirement Question not found. {0}", New Object() {RuleRequirement}, "IsRatingRequirementApplied")
		For Each requiredQuestion As Question In RequiredQuestionList
			result = result AndAlso IsRatingRequirementApplied(SourceWindow, RatingRule, RuleRequirement, requiredQuestion)
			' This stops at the first question that fails, so every question found must satisfy
			' the requirement.
			If result = False Then Exit For
		Next

		FenmeroTrace.WriteLineIf(FenmeroTrace.DesignPressure.TraceVerbose, "Requirement: {0} is met = {1}", New Object() {RuleRequirement, result}, "IsRatingRequirementApplied")
		Return result
	End Function

	Public Overridable Function IsRatingRequirementApplied(ByVal SourceWindow As AWindow, ByVal RatingRule As RatingRule, _
			ByVal RuleRequirement As RatingRuleRequirement, ByVal RequiredQuestion As Question) As Boolean
		Return RatingHelperRoutines.IsRatingRequirementApplied(SourceWindow, RatingRule, RuleRequirement, RequiredQuestion)
	End Function

	Public Overridable Function FindRatingRequirementQuestion(ByVal SourceWindow As AWindow, ByVal RuleRequirement As RatingRuleRequirement) As QuestionList
		Return RatingHelperRoutines.FindRatingRequirementQuestion(SourceWindow, RuleRequirement)
	End Function

    Public Overridable Function GetRatingType(ByVal SourceWindow As AWindow) As String
        Return RatingHelperRoutines.GetRatingType(SourceWindow)
    End Function

    Public Overridable Function GetRatingGroupName(ByVal SourceWindow As AWindow) As String
        Return RatingHelperRoutines.GetRatingGroupName(SourceWindow)
    End Function

    ''' <summary>
    ''' Clears the stop flags on every question and dimension reachable from the unit and from the
    ''' windows SharedLibrary returns.
    ''' </summary>
    Public Overridable Sub ResetStopType(ByVal SourceWindow As AWindow)
        Dim allWinObjs As AWindow()
        Dim allSourceWinObjs As List(Of AWindow)

        Dim allQuestList As QuestionList = New QuestionList
        Dim allDimensionList As DimensionList = New DimensionList

        allWinObjs = SharedLibrary.GetAllWindowObjects(SourceWindow)
        allSourceWinObjs = New List(Of AWindow)(allWinObjs)
        ' The source window is added on its own. Setting noStop twice is harmless, so overlap with
        ' allWinObjs does no damage.
        allSourceWinObjs.Add(SourceWindow)

        For Each SourceWin As AWindow In allSourceWinObjs
            allQuestList.AddRange(GetAllQuestionList(SourceWin))
            allDimensionList.AddRange(SourceWin.Dimensions)
            If Not IsNothing(SourceWin.ParentWindowset) Then allDimensionList.AddRange(SourceWin.ParentWindowset.Dimensions)
        Next

        If Not IsNothing(allQuestList) Then
            For Each ql As Question In allQuestList
                ql.StopType = StopTypeEnum.None
            Next
        End If

        If Not IsNothing(allDimensionList) Then
            For Each dl As Dimension In allDimensionList
                dl.StopType = StopTypeEnum.None
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects questions from the window, its grid, its applique, its glass and, recursively,
    ''' every sub-unit.
    ''' </summary>
    Private Function GetAllQuestionList(ByVal window As AWindow) As QuestionList
        Dim allQuestList As QuestionList = New QuestionList

        'Include all questions at window
        If Not IsNothing(window.QuestionGroups) Then
            For Each qg As QuestionGroup In window.QuestionGroups
                allQuestList.AddRange(qg.Questions)
            Next
        End If

        'Include all questions at window's parent grid
        If Not IsNothing(window.ParentWrapping) Then
            For Each gridQuestGrp As QuestionGroup In window.ParentWrapping.QuestionGroups
                allQuestList.AddRange(gridQuestGrp.Questions)
            Next
        End If

        'Include all questions at window's parent window (applique)
        If Not IsNothing(window.Grilleapp) Then allQuestList.AddRange(window.Grilleapp.Questions)

        'Include all questions at parent window glass
        If Not IsNothing(window.glass) Then
            For Each glassObj As Glass In window.glass
                allQuestList.AddRange(glassObj.Questions)
            Next
        End If

        'Include all questions that uses the current window as parent unit
        For Each unitObj As AWindow In window.SubUnits
            ' The recursion goes as deep as the sub-units are nested.
            allQuestList.AddRange(GetAllQuestionList(unitObj))
        Next

        Return allQuestList
    End Function

	Private Sub UpdateWindowPerformanceRatingDPValues(ByVal window As AWindow, ByVal DPPostive As Single, ByVal DPNegative As Single)
		LibraryObject.RunPKLibraryClassFunction(230, "Description", "UpdateWindowPerformanceRatingDPValues", window, DPPostive, DPNegative)
	End Sub
#End Region

#Region "NFRC Performance Rating Values"
	''' <summary>
	''' When no sub-unit list is returned, the unit calculates its own values first. The composite
	''' step always runs afterwards.
	''' </summary>
	Protected Overridable Sub UpdateCalculatedNFRCValues(ByVal sourceWindow As AWindow)
		Dim WinList As WindowList = NFRCGetSubUnitsToCalculateCompositeRating(sourceWindow)

		If WinList Is Nothing OrElse WinList.Count = 0 Then
			'This internal code is the original behavior before some methods were
			' broken out to make this release work better.
			UpdateCalculatedNFRCValuesPrivate(sourceWindow)
		End If
		' This has to come after the unit's own calculation, because the composite is chosen from
		' values already stored on the units.
		NFRCCalculateCompositeRatingForWindow(sourceWindow)
	End Sub

	' This code was the original UpdateCalculatedNFRCValues method that used 
	' to run for each window.  As a result of addding Composite Rating, this  
	' code has been extracted to allow the refactored calling method to work 
	' more sensibly.
	Private Sub UpdateCalculatedNFRCValuesPrivate(ByVal sourceWindow As AWindow)
		' Every value stays at -1 unless a lookup fills it in. AL is only set by the window-based
		' lookup.
		Dim UValue As Single = -1
		Dim CRValue As Single = -1
		Dim SHGC As Single = -1
		Dim VT As Single = -1
		Dim AL As Single = -1
		Dim extraFieldsValues As String = String.Empty
		Dim extraFieldsMetricValues As String = String.Empty
		' A missing "Ratings" group skips the question updates, but the lookups and the
		' rating-store update still run.
		Dim ratingsQG As QuestionGroup = sourceWindow.QuestionGroups("Ratings")

		Dim logCallHistory As Boolean = DebugMode
		Dim maxRows As Integer = 0
		If logCallHistory Then
			sourceWindow.NFRCPrepHistoryLog()
			maxRows = 100
		End If

		Dim Args As New Dictionary(Of NFRCFields, NFRCFieldInfo)
		' The dynamic field settings take precedence, then the static settings, then the
		' window-based lookup.
		If NFRCFieldSettingDynamic(sourceWindow, Args) Then
			Dim multiRowCalled As Boolean
			Dim rsltList As List(Of ZALDETIA.CommonLibrary.NFRCAnswerValues) = DataAccess.GetNFRCValues(Args, maxRows, multiRowCalled)
			' Values are taken from the first row only when the call does not report a multi-row
			' result. Otherwise they stay -1.
			If multiRowCalled = False AndAlso rsltList IsNot Nothing AndAlso rsltList.Count > 0 Then
				Dim Argw = rsltList.Item(0)
				UValue = Argw.UFactor
				SHGC = Argw.SHGC
				CRValue = Argw.CR
				VT = Argw.VT
				extraFieldsValues = Argw.CPD
				extraFieldsMetricValues = Argw.extraFields
			End If

			' History is recorded only in DebugMode, which is also when maxRows is raised to 100.
			If logCallHistory Then
				sourceWindow.NFRCSetLookupParamtersHistory(Args)

				If rsltList IsNot Nothing Then
					For Each singleRslt As ZALDETIA.CommonLibrary.NFRCAnswerValues In rsltList
						sourceWindow.NFRCAddLookupHistoryEntry(singleRslt)
					Next
				End If
			End If
		Else
			Dim Args1 As New Dictionary(Of NFRCFields, String)
			If NFRCFieldSetting(sourceWindow, Args1) Then
				DataAccess.GetNFRCValues(Args1, UValue, CRValue, SHGC, VT, extraFieldsValues, extraFieldsMetricValues)
			Else
				' This path reads ParentWindowset.ParentWindowGroup without a check, so both must
				' be set here. In the MultiFamily and PrimusWindow contexts no lookup runs and the
				' values stay -1.
				If sourceWindow.ParentWindowset.ParentWindowGroup.WebContext <> WebConfiguratorContext.MultiFamily AndAlso _
				   sourceWindow.ParentWindowset.ParentWindowGroup.WebContext <> WebConfiguratorContext.PrimusWindow Then
					DataAccess.GetNFRCValues(sourceWindow, UValue, CRValue, SHGC, VT, AL, extraFieldsValues, extraFieldsMetricValues)
				End If
			End If
		End If


		If extraFieldsMetricValues = "" Then
			'There used to be an "else" condition here to log errors when there is not an entry in the appropriate table.  That condition no longer applies. The only thing that we look at now is whether there is a ZZZ returned and that is already written to the database log table.
		End If

		' Rounds to two places, for example 0.3249 becomes 0.32. A value of -1 stays -1.
		UValue = Math.Round(UValue, 2)
		SHGC = Math.Round(SHGC, 2)
		CRValue = Math.Round(CRValue, 2)
		VT = Math.Round(VT, 2)
		AL = Math.Round(AL, 2)

		If ratingsQG IsNot Nothing Then
			Dim questPrefix As String = NFRCGetUnitQuestionPrefix(sourceWindow)

			SetNFRCCalculatedQuestion(sourceWindow, ratingsQG.Questions(questPrefix & "U-Factor"), UValue)
			SetNFRCCalculatedQuestion(sourceWindow, ratingsQG.Questions(questPrefix & "CR"), CRValue)
			SetNFRCCalculatedQuestion(sourceWindow, ratingsQG.Questions(questPrefix & "SHGC"), SHGC)
			SetNFRCCalculatedQuestion(sourceWindow, ratingsQG.Questions(questPrefix & "VT"), VT)
			SetNFRCCalculatedQuestion(sourceWindow, ratingsQG.Questions(questPrefix & "AL"), AL)
			SetNFRCCalculatedQuestion(sourceWindow, extraFieldsMetricValues)
			'Field CPD only exist in domestic version
			SetNFRCCalculatedQuestion(sourceWindow, ratingsQG.Questions(questPrefix & "CPD"), extraFieldsValues)
		End If

		UpdateWindowPerformanceRatingNFRCValues(sourceWindow, UValue, SHGC, CRValue, VT, AL, extraFieldsValues)
		UpdateWindowPerformanceRatingNFRCValues(sourceWindow, extraFieldsMetricValues)
	End Sub

	''' <summary>
	''' Each listed sub-unit calculates its own values first, then one rated unit's values are
	''' spread to every composite-rated unit.
	''' </summary>
	Public Overridable Sub NFRCCalculateCompositeRatingForWindow(ByVal sourceWindow As AWindow)
		If sourceWindow Is Nothing Then Exit Sub

		Dim requiredList As WindowList = NFRCGetSubUnitsToCalculateCompositeRating(sourceWindow)
		'Insure that the windows need to calculate their own 
		' values get calculated first.
		If requiredList IsNot Nothing AndAlso requiredList.Count > 0 Then
			For i As Integer = 0 To requiredList.Count - 1
				Dim winObj As AWindow = requiredList(i)
				If winObj Is sourceWindow Then
					' do nothing.  This branch will never be used.
				Else
					UpdateCalculatedNFRCValuesPrivate(winObj)
				End If
			Next
		End If

		Dim fgList As WindowList = NFRCGetCompositeRatedUnits(sourceWindow)
		If fgList IsNot Nothing AndAlso fgList.Count > 0 Then
			' This returns a new list, so the Sort in NFRCGetCompositeRatingWindow reorders that
			' list and not fgList.
			Dim refreshedRatedUnits As WindowList = NFRCGetRatedUnitsForCompositeRatingCalculation(fgList)
			NFRCSetCompositeRatings(refreshedRatedUnits, fgList)
		End If
	End Sub

#Region "Composite Ratings"
	Public Overridable Function NFRCGetCompositeRatedUnits(ByVal sourceWindow As AWindow) As WindowList
		Dim result As WindowList = Nothing

		If sourceWindow IsNot Nothing Then
			Select Case sourceWindow.SubUnitType
				Case SubUnitTypes.NotSpecified
					Dim subUnitFrameGroup As FrameGroup = Nothing
					Dim loopAgain As Boolean = False

					'Since the a frame group was not found, then use the current window as the source
					'of the composite ratings.
					loopAgain = loopAgain AndAlso (subUnitFrameGroup Is Nothing OrElse subUnitFrameGroup.WIDs.Count < 1)

					loopAgain = loopAgain AndAlso (result Is Nothing OrElse result.Count = 0)

					If loopAgain Then
						'Originally this code called a method to return the list of frame groups.
						' This code is not related to that return type, but it does use that 
						' return type as a means of parameterizing a method to place the window
						' into a WindowList object.
						result = New WindowList(New AWindow() {sourceWindow})
					End If
				' Other sub-unit types get Nothing, which makes the composite step do nothing.
				Case Else
					' Not relevent for this method at this time.
			End Select
		End If
		Return result
	End Function

	Public Overridable Function NFRCGetFrameGroupProperties(ByVal sourceWindow As AWindow) As GenerateFrameGroupsParam
		Dim result As GenerateFrameGroupsParam = Nothing

		' Returns Nothing when the window has no window group. Otherwise only HtMull is given as a
		' source mull type.
		Dim currWindowGroup As AWindowGroup = sourceWindow.GetWindowGroup
		If currWindowGroup IsNot Nothing Then
			result = New GenerateFrameGroupsParam(currWindowGroup, New List(Of MullTypes))

			result.SourceMullTypes.Add(MullTypes.HtMull)
		End If

		Return result
	End Function

	Public Overridable Function NFRCGetSubUnitsToCalculateCompositeRating(ByVal sourceWindow As AWindow) As WindowList
		Dim result As WindowList = Nothing

		If sourceWindow IsNot Nothing Then
			'This method has not been implemented.
		End If

		If result Is Nothing Then
			'	Return an empty WindowList object so that calling code can 
			'	iterate through the returned list without running into a 
			'	NullReferenceExceptions.
			result = New WindowList
		End If

		Return result
	End Function

	Public Overridable Function NFRCGetRatedUnitsForCompositeRatingCalculation(ByVal compositeRatedWindows As WindowList) As WindowList
		' The capacity is only a starting size. The list grows as windows are added.
		Dim rsltWinList As WindowList = New WindowList(1)

		If compositeRatedWindows IsNot Nothing AndAlso compositeRatedWindows.Count > 0 Then
			For Each eachWindow As AWindow In compositeRatedWindows
				rsltWinList.Add(eachWindow)
			Next
		End If

		Return rsltWinList
	End Function

	Public Overridable Sub NFRCSetCompositeRatings(ByVal unitsWithRatings As WindowList, ByVal compositeRatedWindows As WindowList)
		' If either list is empty, or no window or fields are found, every unit keeps the values
		' it already has.
		If unitsWithRatings Is Nothing OrElse unitsWithRatings.Count < 1 Then Exit Sub
		If compositeRatedWindows Is Nothing OrElse compositeRatedWindows.Count < 1 Then Exit Sub

		Dim selectedWin As AWindow = NFRCGetCompositeRatingWindow(unitsWithRatings)
		If selectedWin Is Nothing Then Exit Sub

		'  Find which questions need to have values copied from the composite rating
		Dim compRatingResults As List(Of NFRCField) = NFRCGetRatingFields(selectedWin)
		If compRatingResults Is Nothing Then Exit Sub

		' Each target window uses its own question prefix, so the same field lands in that
		' window's prefixed question. The window also receives the Clone of the selected window's
		' PerformanceRatingValues.
		For Each winObj As AWindow In compositeRatedWindows
			Dim currRatingGroup As QuestionGroup = winObj.QuestionGroups("Ratings")
			If currRatingGroup IsNot Nothing Then
				Dim prefixString As String = NFRCGetUnitQuestionPrefix(winObj)

				For Each rsltDef As NFRCField In compRatingResults
					SetNFRCCalculatedQuestion(winObj, currRatingGroup.Questions(prefixString & rsltDef.QuestionName), rsltDef.AnswerValue)
				Next
			End If

			'  PerformanceRatingValues is the container used to store the ratings
			' that will be used for filtering.
			winObj.PerformanceRatingValues = selectedWin.PerformanceRatingValues.Clone
		Next
	End Sub

	Public Overridable Function NFRCGetCompositeRatingWindow(ByVal unitsWithRatings As WindowList) As AWindow
		If unitsWithRatings IsNot Nothing AndAlso unitsWithRatings.Count > 0 Then
			' This sorts the caller's list in place with NfrcUnitRatingComparer, and the first
			' item after sorting becomes the composite source. A single unit is returned without
			' sorting.
			If unitsWithRatings.Count > 1 Then unitsWithRatings.Sort(New NfrcUnitRatingComparer)
			Return unitsWithRatings.Item(0)
		End If

		Return Nothing
	End Function
#End Region

#End Region

End Class
