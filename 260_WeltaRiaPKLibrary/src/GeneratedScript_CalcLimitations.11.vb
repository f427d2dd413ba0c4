' Evaluates a fixed list of configuration rules against one window and records a limitation for
' each rule whose condition holds. Each rule reads answers and visibility flags from winProps,
' usually ends with one or more named custom conditions such as a language check, and when true
' builds a limitation from a rule message, a level, a type and a target question. Results build up
' in SourceCommon.LimitationErrors, the only state the rules share, and each add is guarded by a
' Contains test so an equal entry is not added twice. Rules run in the order listed and do not
' depend on one another, so several can fire for the same window. One rule instead passes all six
' property objects on to a separate method.
Option Strict Off
Option Explicit On

Imports WeltaRia.CommonLibrary

Imports WeltaRia.CommonLibrary.FrameworkLib

Partial Public Class GeneratedScript_CalcLimitations
	Inherits NonCS_CalcLimitations
	
	#Region "Rule-Based Limitation methods 5"
	
	''' <summary>
	''' Answers and visibility flags come only from winProps. The window group, wrap, window set and
	''' window objects are read only to build the parameter for each custom condition, and gaProps
	''' is used only when it is forwarded to ApplyRuleBasedLimitations_R90090. The method returns
	''' nothing: its only direct effect is adding entries to SourceCommon.LimitationErrors. A new
	''' CustomWindowLimitationConditionParam is built for every CustomCondition call, so conditions
	''' never share a parameter instance.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub ApplyRuleBasedLimitations_S6( _
	ByVal SourceCommon As MIREVELCommon, _
	ByVal gaProps As GrilleAppInfo_LIM, _
	ByVal wrapProps As WrapInfo_LIM, _
	ByVal winProps As WindowInfo_LIM, _
	ByVal wsProps As WindowSetInfo_LIM, _
	ByVal wgProps As WindowGroupInfo_LIM)

        '------------------------------------------
		'--- Begin logic for Rule 82850 
		'------------------------------------------
				If winProps.iSeriesID = 18 _
				AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) _
				AndAlso winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' Reached only for series 18 when both aluminum base color questions are
					' visible and hold exactly the literal answers shown, and IsEnglish holds.
					' Because AndAlso short-circuits, IsEnglish is called only after every answer
					' test has passed. The limitation is attached to Q16_ColorFinish_Paint, which
					' the condition itself never reads.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_82850, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q16_ColorFinish_Paint)
					' The source list names the question the limitation is attached to, followed
					' by the two color questions whose answers triggered it.
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q16_ColorFinish_Paint,winProps.Q91_BaseColor_ExteriorAluminumBaseColor,winProps.Q92_BaseColor_InteriorAluminumBaseColor})
					' Equality is decided by how Limitations compares itself. If an equal
					' limitation is already in the list, whether added by an earlier rule in this
					' method or already present before the call, this rule leaves the list
					' unchanged.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 82850 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 82849 
		'------------------------------------------
				If winProps.iSeriesID = 18 _
				AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) _
				AndAlso winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule matches Rule 82850 in its tests, level and target. It differs only
					' in its message and in testing IsFrench instead of IsEnglish. The two
					' language conditions are evaluated separately, so whether one, both or
					' neither fires depends only on what those conditions return.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_82849, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q16_ColorFinish_Paint)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q16_ColorFinish_Paint,winProps.Q91_BaseColor_ExteriorAluminumBaseColor,winProps.Q92_BaseColor_InteriorAluminumBaseColor})
					' The same duplicate guard as the English rule, applied to this rule's own
					' limitation.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 82849 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 90090 
		'--- calling: ApplyRuleBasedLimitations_R90090  
		'------------------------------------------
				If winProps.QV96_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso IsVisible(winProps.Q96_Hardware_LockType) _
				OrElse winProps.QV96_Hardware_LockTypeAnswer = "Mortise Two Point" AndAlso IsVisible(winProps.Q96_Hardware_LockType) _
				OrElse winProps.QV96_Hardware_LockTypeAnswer = "Prep for Mortise Handle" AndAlso IsVisible(winProps.Q96_Hardware_LockType) _
				OrElse winProps.QV96_Hardware_LockTypeAnswer = "Prep for Mortise Handle 2 Pt" AndAlso IsVisible(winProps.Q96_Hardware_LockType) _
				Then
					' AndAlso binds tighter than OrElse, so the test reads as four alternatives of
					' the form (answer = literal AndAlso visible). For example, "Mortise Two
					' Point" with the lock question visible fails the first alternative and passes
					' the second. Unlike the other rules here, no custom condition is tested
					' before the call, and all six property objects, including gaProps, are passed
					' through unchanged.
					ApplyRuleBasedLimitations_R90090(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
				End If
		'------------------------------------------
		'--- End logic for Rule 90090 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 84295 
		'------------------------------------------
				If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 13.75 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' The product type string is checked for null or empty first, so IndexOf is
					' never called on Nothing. The search ignores case, so any type containing
					' "sliding" in any casing passes. The width test is strict: a width of 13.75
					' does not fire, while 13.76 does. The width value and the visibility of Q57
					' decide the rule, but the limitation is attached to Q19.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_84295, LimitationLevels.Level0, LimitationTypes.Show, winProps.Q19_Frame_CustomJambOverallWidth)
					' The source list holds the target Q19 and the two frame answer questions.
					' Q57, whose value drove the width test, is not included.
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q19_Frame_CustomJambOverallWidth,winProps.Q28_Frame_JambWidth,winProps.Q98_Frame_OtherJambExtensionWidth})
					' The duplicate guard here works the same way as for every other rule in this
					' method.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 84295 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 84297 
		'------------------------------------------
				If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 13.75 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule matches Rule 84295 in its tests, target and sources, but uses
					' IsEnglish and its own message. Like Rule 84295, it applies to any series,
					' because unlike Rules 87969 and 87970 it has no series test.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_84297, LimitationLevels.Level0, LimitationTypes.Show, winProps.Q19_Frame_CustomJambOverallWidth)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q19_Frame_CustomJambOverallWidth,winProps.Q28_Frame_JambWidth,winProps.Q98_Frame_OtherJambExtensionWidth})
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 84297 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 87969 
		'------------------------------------------
				If winProps.iSeriesID <> 1 _
				AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue = 7.25 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				AndAlso winProps.QV99_Frame_BaseJambDepthFloatValue = 7.25 AndAlso IsVisible(winProps.Q99_Frame_BaseJambDepthFreeNumeric) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iSeriesID <> 1 _
				 AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				 AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				 AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				 AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue = 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				 AndAlso winProps.QV99_Frame_BaseJambDepthFloatValue = 6.625 AndAlso IsVisible(winProps.Q99_Frame_BaseJambDepthFreeNumeric) _
				 AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iSeriesID <> 18 _
				 AndAlso winProps.iSeriesID <> 1 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				 AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				 AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				 AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue = 5.5 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				 AndAlso winProps.QV99_Frame_BaseJambDepthFloatValue = 5.5 AndAlso IsVisible(winProps.Q99_Frame_BaseJambDepthFreeNumeric) _
				 AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' Three alternatives are joined by OrElse. Each repeats every test and differs
					' only in one shared value, 7.25, 6.625 or 5.5, which the overall width and
					' the base depth must both equal exactly. For example, width 7.25 with depth
					' 6.625 matches none of the branches, and neither does a width of 7.2. Series
					' 1 and 18 are excluded in every branch. The third branch tests them in
					' swapped order, which gives the same result.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_87969, LimitationLevels.Level0, LimitationTypes.Show, winProps.Q19_Frame_CustomJambOverallWidth)
					' Unlike Rules 84295 and 84297, the base jamb depth question is a source here,
					' alongside the target and the two frame answer questions.
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q19_Frame_CustomJambOverallWidth,winProps.Q28_Frame_JambWidth,winProps.Q98_Frame_OtherJambExtensionWidth,winProps.Q99_Frame_BaseJambDepthFreeNumeric})
					' Equal limitations produced through any of the three branches are caught by
					' the same guard, because the branches share one creation path.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 87969 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 87970 
		'------------------------------------------
				If winProps.iSeriesID <> 1 _
				AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue = 7.25 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				AndAlso winProps.QV99_Frame_BaseJambDepthFloatValue = 7.25 AndAlso IsVisible(winProps.Q99_Frame_BaseJambDepthFreeNumeric) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iSeriesID <> 1 _
				 AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				 AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				 AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				 AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue = 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				 AndAlso winProps.QV99_Frame_BaseJambDepthFloatValue = 6.625 AndAlso IsVisible(winProps.Q99_Frame_BaseJambDepthFreeNumeric) _
				 AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iSeriesID <> 1 _
				 AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				 AndAlso winProps.QV28_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) _
				 AndAlso winProps.QV98_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q98_Frame_OtherJambExtensionWidth) _
				 AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue = 5.5 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) _
				 AndAlso winProps.QV99_Frame_BaseJambDepthFloatValue = 5.5 AndAlso IsVisible(winProps.Q99_Frame_BaseJambDepthFreeNumeric) _
				 AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule has the same three-branch width and depth test as Rule 87969, with
					' IsFrench in each branch and its own message. For example, a series 5 sliding
					' product with width and depth both 5.5 reaches this line only through the
					' third branch.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_87970, LimitationLevels.Level0, LimitationTypes.Show, winProps.Q19_Frame_CustomJambOverallWidth)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q19_Frame_CustomJambOverallWidth,winProps.Q28_Frame_JambWidth,winProps.Q98_Frame_OtherJambExtensionWidth,winProps.Q99_Frame_BaseJambDepthFreeNumeric})
					' The duplicate guard is the same as in the English rule.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 87970 
		'------------------------------------------

		
		'------------------------------------------
		'--- Begin logic for Rule 58534 
		'------------------------------------------
				If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				AndAlso winProps.QV100_Glass_InteriorPanelGlassTypeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q100_Glass_InteriorPanelGlassType) _
				AndAlso winProps.QV100_Glass_InteriorPanelGlassTypeAnswer <> "Clear" AndAlso IsVisible(winProps.Q100_Glass_InteriorPanelGlassType) _
				AndAlso winProps.QV100_Glass_InteriorPanelGlassTypeAnswer <> "Low-E/Argon" AndAlso IsVisible(winProps.Q100_Glass_InteriorPanelGlassType) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This fires for a sliding product whose interior panel glass answer is
					' anything except the three excluded literals. Only the exact text
					' "Unanswered" counts as no answer, so an empty answer also passes the <>
					' tests. The three IsVisible calls all check the same question, so a hidden
					' question makes the whole rule false on the first check.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_58534, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q100_Glass_InteriorPanelGlassType)
					' The only source is the glass question, which is also the target.
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q100_Glass_InteriorPanelGlassType})
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 58534 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 58535 
		'------------------------------------------
				If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
				AndAlso winProps.QV100_Glass_InteriorPanelGlassTypeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q100_Glass_InteriorPanelGlassType) _
				AndAlso winProps.QV100_Glass_InteriorPanelGlassTypeAnswer <> "Clear" AndAlso IsVisible(winProps.Q100_Glass_InteriorPanelGlassType) _
				AndAlso winProps.QV100_Glass_InteriorPanelGlassTypeAnswer <> "Low-E/Argon" AndAlso IsVisible(winProps.Q100_Glass_InteriorPanelGlassType) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule has the same tests as Rule 58534, but with IsFrench and its own
					' message.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_58535, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q100_Glass_InteriorPanelGlassType)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q100_Glass_InteriorPanelGlassType})
					' The duplicate guard is the same as in Rule 58534.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 58535 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 59335 
		'------------------------------------------
				If winProps.QV102_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q102_Garden_DoorModel) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.QV102_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q102_Garden_DoorModel) _
				 AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' The test reads as (Cambered Top AndAlso visible AndAlso IsEnglish) OrElse
					' (Round Top AndAlso visible AndAlso IsEnglish). The two answers exclude each
					' other, and each alternative compares the answer first, so IsEnglish runs at
					' most once per evaluation.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_59335, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q102_Garden_DoorModel)
					' The source and the target are the same door model question.
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q102_Garden_DoorModel})
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 59335 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 59336 
		'------------------------------------------
				If winProps.QV102_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q102_Garden_DoorModel) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.QV102_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q102_Garden_DoorModel) _
				 AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule has the same two-alternative door model test as Rule 59335, with
					' IsFrench. As there, the language condition runs at most once.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_59336, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q102_Garden_DoorModel)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q102_Garden_DoorModel})
					' The duplicate guard is the same as in Rule 59335.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 59336 
		'------------------------------------------
		
		
		'------------------------------------------
		'--- Begin logic for Rule 59469 
		'------------------------------------------
				If winProps.QV103_Frame_InteriorPVCJTrim34Answer <> "Unanswered" AndAlso IsVisible(winProps.Q103_Frame_InteriorPVCJTrim34) _
				AndAlso winProps.QV103_Frame_InteriorPVCJTrim34Answer <> "None" AndAlso IsVisible(winProps.Q103_Frame_InteriorPVCJTrim34) _
				AndAlso winProps.QV104_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q104_Frame_InteriorFrameMaterial) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' The trim answer must be something other than "Unanswered" or "None", and the
					' interior frame material must be exactly "Wood Inside". The limitation is
					' attached to the frame material question, and the trim question is listed as
					' a second source.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_59469, LimitationLevels.Level0, LimitationTypes.Show, winProps.Q104_Frame_InteriorFrameMaterial)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q104_Frame_InteriorFrameMaterial,winProps.Q103_Frame_InteriorPVCJTrim34})
					' The duplicate guard is the same as in the other rules.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 59469 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 59470 
		'------------------------------------------
				If winProps.QV104_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q104_Frame_InteriorFrameMaterial) _
				AndAlso winProps.QV103_Frame_InteriorPVCJTrim34Answer <> "Unanswered" AndAlso IsVisible(winProps.Q103_Frame_InteriorPVCJTrim34) _
				AndAlso winProps.QV103_Frame_InteriorPVCJTrim34Answer <> "None" AndAlso IsVisible(winProps.Q103_Frame_InteriorPVCJTrim34) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule repeats the tests of Rule 59469 in a different order. With
					' AndAlso, the order changes only which test runs first. The outcome is the
					' same, as long as IsVisible has no side effects.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_59470, LimitationLevels.Level0, LimitationTypes.Show, winProps.Q104_Frame_InteriorFrameMaterial)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q104_Frame_InteriorFrameMaterial,winProps.Q103_Frame_InteriorPVCJTrim34})
					' The duplicate guard is the same as in Rule 59469.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 59470 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 66459 
		'------------------------------------------
				If winProps.iPType = ProductTypes.Window AndAlso winProps.iSeriesID = 19 _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iSeriesID = 24 _
				 AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This applies to product type Window in series 19 or 24 under IsFrench. No
					' source questions are set, so the limitation carries only its target,
					' D105_CallWidthFree. A series 19 or 24 window also meets Rule 68270, so when
					' IsFrench holds, both rules try to add their own limitation, each passing
					' through its own Contains test.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_66459, LimitationLevels.Level2, LimitationTypes.Show, winProps.D105_CallWidthFree)
					' This is the first rule in the method that skips SetSourceWindowQuestions and
					' goes straight to the duplicate guard.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 66459 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 66460 
		'------------------------------------------
				If winProps.iPType = ProductTypes.Window AndAlso winProps.iSeriesID = 19 _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iPType = ProductTypes.Window AndAlso winProps.iSeriesID = 24 _
				 AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule is the same as Rule 66459 but uses IsEnglish. It overlaps in the
					' same way with Rule 68271 for series 19 and 24.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_66460, LimitationLevels.Level2, LimitationTypes.Show, winProps.D105_CallWidthFree)
					' As in Rule 66459, the limitation is added without any source questions.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 66460 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 66034 
		'------------------------------------------
				If winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin) _
				AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin) _
				AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) _
				AndAlso _
				 CustomCondition("HasAnyMulledDSSidelites", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) _
				AndAlso _
				 CustomCondition("HasWeldedPVCUnits", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' The brickmould answer must be something other than the three excluded
					' literals. After that, three custom conditions must all hold. They are
					' evaluated left to right, and each runs only if the one before it passed. The
					' target, Q106, is not read by the condition, but it is listed first among the
					' sources, followed by Q26.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_66034, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q106_Frame_AnodizedSillExtension)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q106_Frame_AnodizedSillExtension,winProps.Q26_Frame_BrickmouldorNailFin})
					' The duplicate guard is the same as in the other rules.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 66034 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 66039 
		'------------------------------------------
				If winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin) _
				AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin) _
				AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) _
				AndAlso _
				 CustomCondition("HasAnyMulledDSSidelites", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) _
				AndAlso _
				 CustomCondition("HasWeldedPVCUnits", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule has the same tests as Rule 66034, but with IsFrench as the first
					' custom condition. The two sidelite and PVC conditions are the same in both.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_66039, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q106_Frame_AnodizedSillExtension)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q106_Frame_AnodizedSillExtension,winProps.Q26_Frame_BrickmouldorNailFin})
					' The duplicate guard is the same as in Rule 66034.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 66039 
		'------------------------------------------
		
		
		'------------------------------------------
		'--- Begin logic for Rule 68270 
		'------------------------------------------
				If winProps.iSeriesID <> 1 AndAlso winProps.iPType = ProductTypes.Window AndAlso winProps.iSeriesID <> 18 _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule checks no answers. It fires for product type Window in any series
					' except 1 and 18 whenever IsFrench holds. For example, a series 19 window
					' fires both this rule and Rule 66459. No source questions are set.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_68270, LimitationLevels.Level2, LimitationTypes.Show, winProps.D105_CallWidthFree)
					' The duplicate guard compares this limitation with everything added earlier,
					' including the one from Rule 66459.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 68270 
		'------------------------------------------
		
		
		'------------------------------------------
		'--- Begin logic for Rule 68271 
		'------------------------------------------
				If winProps.iSeriesID <> 1 AndAlso winProps.iPType = ProductTypes.Window AndAlso winProps.iSeriesID <> 18 _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule is the same as Rule 68270 but uses IsEnglish, so it overlaps Rule
					' 66460 for series 19 and 24.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_68271, LimitationLevels.Level2, LimitationTypes.Show, winProps.D105_CallWidthFree)
					' As in Rule 68270, the limitation is added without any source questions.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 68271 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 68272 
		'------------------------------------------
				If winProps.iPType = ProductTypes.IGU AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Assembled" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Knocked Down" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iPType = ProductTypes.IGU AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Assembled" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				 AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Knocked Down" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) _
				 AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This fires for IGU products whose assembly answer is neither "Assembled" nor
					' "Knocked Down", whose panel answer is Center Panel Operating Left or Right,
					' and for which IsFrench holds. The two OrElse alternatives differ only in the
					' panel literal. The target D105_CallWidthFree is not among the source
					' questions set on the next line.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_68272, LimitationLevels.Level2, LimitationTypes.Show, winProps.D105_CallWidthFree)
					' Only the assembly and operating panel questions are recorded as sources.
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q107_UnitType_Assembly,winProps.Q108_UnitType_OperatingPanelExteriorView})
					' The duplicate guard is the same as in the other rules.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 68272 
		'------------------------------------------
		
		
		'------------------------------------------
		'--- Begin logic for Rule 68273 
		'------------------------------------------
				If winProps.iPType = ProductTypes.IGU AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Assembled" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Knocked Down" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) OrElse winProps.iPType = ProductTypes.IGU AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Assembled" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				 AndAlso winProps.QV107_UnitType_AssemblyAnswer <> "Knocked Down" AndAlso IsVisible(winProps.Q107_UnitType_Assembly) _
				 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) _
				 AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule has the same IGU assembly and panel test as Rule 68272, but with
					' IsEnglish and its own message.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_68273, LimitationLevels.Level2, LimitationTypes.Show, winProps.D105_CallWidthFree)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q107_UnitType_Assembly,winProps.Q108_UnitType_OperatingPanelExteriorView})
					' The duplicate guard is the same as in Rule 68272.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 68273 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 71757 
		'------------------------------------------
				If winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' There is no product type or series test, so any product with the visible
					' answer Center Panel Operating Left fires this rule under IsFrench. For
					' example, an IGU that also meets Rule 68272 adds both limitations, each
					' subject to its own Contains check.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_71757, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q108_UnitType_OperatingPanelExteriorView)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView})
					' The duplicate guard is the same as in the other rules.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 71757 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 71758 
		'------------------------------------------
				If winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) _
				AndAlso _
				 CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This rule is the same as Rule 71757 but uses IsEnglish and its own message,
					' so it overlaps Rule 68273 in the same way.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_71758, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q108_UnitType_OperatingPanelExteriorView)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView})
					' The duplicate guard is the same as in Rule 71757.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 71758 
		'------------------------------------------


		'------------------------------------------
		'--- Begin logic for Rule 71754 
		'------------------------------------------
				If winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) _
				AndAlso _
				 CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) Then
					' This matches on the Center Panel Operating Right answer under IsFrench for
					' any product type. It uses the same target and source question as Rules 71757
					' and 71758.
					Dim localLimit As Limitations = CreateLimitation(GetRuleMessage_71754, LimitationLevels.Level2, LimitationTypes.Show, winProps.Q108_UnitType_OperatingPanelExteriorView)
					localLimit.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView})
					' This is the last rule in the method. After this check,
					' SourceCommon.LimitationErrors holds everything added by the rules that
					' fired, and by the delegated method if it was called.
					If Not SourceCommon.LimitationErrors.Contains(localLimit) Then
						SourceCommon.LimitationErrors.Add(localLimit)
					End If
				End If
		'------------------------------------------
		'--- End logic for Rule 71754 
		'------------------------------------------
	
	End Sub
	
	#End Region
	
End Class
