Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.CommonLibrary
Imports PKDEFS = ZALDETIA.Protocols.CSConversion.PARADIGM_KNOWLEDGE_DEFINITION
Imports QUESTION_CONSTANTS = ZALDETIA.Protocols.CSConversion.QUESTION_CONSTANTS
Imports ZALDETIA.Protocols

Partial Public Class GeneratedScript_CalcLimitations
	Inherits WeltaRia.PKLibrary.NonCS_CalcLimitations

#Region " Rule Based Limitations Methods "

#Region "Rule 74302: KwikSeek Part Search is Not they only source of part"
	''' <summary>
	''' Adds message 74300 when part-search validation fails under the French condition, and message
	''' 74301 when it fails under the English condition; both can be added if both language
	''' conditions are true.
	''' </summary>
	<JitInPKCaching()>
	Private Sub ApplyRuleBasedLimitations_R74302(ByVal SourceCommon As WeltaRia.MIREVELCommon, _
												ByVal gaProps As GeneratedScript_CalcLimitations.GrilleAppInfo_LIM, _
												ByVal wrapProps As GeneratedScript_CalcLimitations.WrapInfo_LIM, _
												ByVal winProps As GeneratedScript_CalcLimitations.WindowInfo_LIM, _
												ByVal wsProps As GeneratedScript_CalcLimitations.WindowSetInfo_LIM, _
												ByVal wgProps As GeneratedScript_CalcLimitations.WindowGroupInfo_LIM)
		' Lazy cache: the condition is computed and the NotSet flag cleared in a single-line If,
		' because the colon keeps both statements inside the If; later checks reuse
		' CF_ValidatePartSearchResults without calling CustomCondition again.
		If winProps.CFNotSet_ValidatePartSearchResults Then winProps.CF_ValidatePartSearchResults = CustomCondition("ValidatePartSearchResults", New WeltaRia.PKLibrary.NonCS_CalcLimitations.CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_ValidatePartSearchResults = False
		If Not winProps.CF_ValidatePartSearchResults Then
			' IsFrench is only computed, and cached, when validation has failed, so on a passing
			' window this rule leaves CFNotSet_IsFrench untouched for later rules.
			If winProps.CFNotSet_IsFrench Then winProps.CF_IsFrench = CustomCondition("IsFrench", New WeltaRia.PKLibrary.NonCS_CalcLimitations.CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
			If winProps.CF_IsFrench Then
				' The limitation is tied to the search-part question, which is also the only
				' question registered as its source below.
				Dim MyLimitation As WeltaRia.Limitations = CreateLimitation(Me.GetRuleMessage_74300, 0, 0, winProps.Q115_Parts_SearchPart)
				MyLimitation.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q115_Parts_SearchPart})
				' The Contains guard keeps a second equal limitation (as judged by the list's
				' Contains) out of the list when the rule runs again for the same SourceCommon.
				If Not SourceCommon.LimitationErrors.Contains(MyLimitation) Then SourceCommon.LimitationErrors.Add(MyLimitation)
			End If
		End If
		' Unlike the French branch, the language test comes first here, so IsEnglish is computed
		' even when validation passes.
		If winProps.CFNotSet_IsEnglish Then winProps.CF_IsEnglish = CustomCondition("IsEnglish", New WeltaRia.PKLibrary.NonCS_CalcLimitations.CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
		If winProps.CF_IsEnglish Then
			If winProps.CFNotSet_ValidatePartSearchResults Then winProps.CF_ValidatePartSearchResults = CustomCondition("ValidatePartSearchResults", New WeltaRia.PKLibrary.NonCS_CalcLimitations.CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_ValidatePartSearchResults = False
			If Not winProps.CF_ValidatePartSearchResults Then
				' Same shape as the French branch, but with message 74301; the two branches differ
				' only in message and in the order of their two tests.
				Dim MyLimitation As WeltaRia.Limitations = CreateLimitation(Me.GetRuleMessage_74301, 0, 0, winProps.Q115_Parts_SearchPart)
				MyLimitation.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q115_Parts_SearchPart})
				If Not SourceCommon.LimitationErrors.Contains(MyLimitation) Then SourceCommon.LimitationErrors.Add(MyLimitation)
			End If
		End If
	End Sub
#End Region

#Region "Rule 81385: Euro black ext black int hardware is only available series 7 two pt mortise lock"
	''' <summary>
	''' Adds no limitation itself: it routes to deeper rules based on the paint option and on the
	''' lock type for series ID 19.
	''' </summary>
	<JitInPKCaching()>
	Private Sub ApplyRuleBasedLimitations_R81385(ByVal SourceCommon As WeltaRia.MIREVELCommon, _
												ByVal gaProps As GeneratedScript_CalcLimitations.GrilleAppInfo_LIM, _
												ByVal wrapProps As GeneratedScript_CalcLimitations.WrapInfo_LIM, _
												ByVal winProps As GeneratedScript_CalcLimitations.WindowInfo_LIM, _
												ByVal wsProps As GeneratedScript_CalcLimitations.WindowSetInfo_LIM, _
												ByVal wgProps As GeneratedScript_CalcLimitations.WindowGroupInfo_LIM)
		' Each clause pairs an answer with IsVisible, so a hidden paint question never matches
		' whatever answer it still holds; VB's string = here is an exact, case-sensitive match
		' under the default binary compare.
		If (winProps.QV16_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) OrElse _
		(winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) OrElse _
		(winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) Then
			' Runs for any of the three listed paint options, for example "Exterior" with the
			' paint question visible.
			ApplyRuleBasedLimitations_R81387(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
		' Both lock-type clauses require iSeriesID = 19 and a visible lock-type question; a One
		' Point or Two Point mortise on any other series skips the call.
		If (winProps.iSeriesID = 19 AndAlso winProps.QV96_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso IsVisible(winProps.Q96_Hardware_LockType)) OrElse _
		(winProps.iSeriesID = 19 AndAlso winProps.QV96_Hardware_LockTypeAnswer = "Mortise Two Point" AndAlso IsVisible(winProps.Q96_Hardware_LockType)) Then
			' This call does not depend on the paint branch above, so both delegations can happen
			' in one pass.
			ApplyRuleBasedLimitations_R81392(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
	End Sub
#End Region

#Region "Rule 81387: Brass and Brushed Chrome Lock Color Not Available, Select Another."
	''' <summary>
	''' Passes control to rule 90240 only when the lock color is visible and is none of the eleven
	''' listed finishes.
	''' </summary>
	<JitInPKCaching()>
	Private Sub ApplyRuleBasedLimitations_R81387(ByVal SourceCommon As WeltaRia.MIREVELCommon, _
												ByVal gaProps As GeneratedScript_CalcLimitations.GrilleAppInfo_LIM, _
												ByVal wrapProps As GeneratedScript_CalcLimitations.WrapInfo_LIM, _
												ByVal winProps As GeneratedScript_CalcLimitations.WindowInfo_LIM, _
												ByVal wsProps As GeneratedScript_CalcLimitations.WindowSetInfo_LIM, _
												ByVal wgProps As GeneratedScript_CalcLimitations.WindowGroupInfo_LIM)
		' Not binds looser than = but tighter than AndAlso, so each line reads (answer <> literal)
		' AndAlso visible; because every clause repeats IsVisible, a hidden lock-color question
		' fails the whole test.
		If (Not winProps.QV97_Hardware_LockColorAnswer = "Brass" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Brushed Chrome" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Brass PVD Finish" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Oil Rubbed Bronze" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Satin Nickel" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Brass Plated" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Brushed Chrome" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Oil Rubbed Bronze" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Satin Nickle" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Contemporary Satin Nickle" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) Then
			' Example: a visible lock color of "Black Ext Black Int" is not in the list, so rule
			' 90240 runs; "Satin Nickel" stops the chain here.
			ApplyRuleBasedLimitations_R90240(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
	End Sub
#End Region

#Region "Rule 90240: Only Black Ext Black Int color available with Black Color Finish. Black Mortise hardware not available with Prime Paint Option"
	''' <summary>
	''' Chooses one of three follow-up rules from the painted color, reading the exterior color
	''' (Q89) for "Exterior" and "Different" paint and the shared paint color (Q117) for "Same".
	''' </summary>
	<JitInPKCaching()>
	Private Sub ApplyRuleBasedLimitations_R90240(ByVal SourceCommon As WeltaRia.MIREVELCommon, _
												ByVal gaProps As GeneratedScript_CalcLimitations.GrilleAppInfo_LIM, _
												ByVal wrapProps As GeneratedScript_CalcLimitations.WrapInfo_LIM, _
												ByVal winProps As GeneratedScript_CalcLimitations.WindowInfo_LIM, _
												ByVal wsProps As GeneratedScript_CalcLimitations.WindowSetInfo_LIM, _
												ByVal wgProps As GeneratedScript_CalcLimitations.WindowGroupInfo_LIM)
		' The black test: for example paint "Yes (Exterior and Interior Same)" with a visible Q117
		' of "A-23 gentek black" matches, whatever Q89 holds.
		If ((winProps.QV16_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor))) OrElse _
		((winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor))) OrElse _
		((winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (winProps.QV117_ColorFinish_PaintColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q117_ColorFinish_PaintColor))) _
		 Then
			' The three If blocks are independent rather than ElseIf, but their color tests
			' exclude each other (black, brown, neither), so at most one delegate runs per call.
			ApplyRuleBasedLimitations_R90233(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
		' Same structure as the black test, with "A-19 gentek commercial brown" in place of black.
		If ((winProps.QV16_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor))) OrElse _
		((winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor))) OrElse _
		((winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (winProps.QV117_ColorFinish_PaintColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q117_ColorFinish_PaintColor))) _
		 Then
			' Reached only for brown, so the black and other-color branches cannot also fire for
			' the same answers.
			ApplyRuleBasedLimitations_R90236(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
		' The catch-all branch: the color question must be visible and its answer must be neither
		' brown nor black; if the relevant color question is hidden, none of the three branches
		' runs.
		If ((winProps.QV16_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (Not winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)) AndAlso (Not winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor))) OrElse _
		((winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (Not winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)) AndAlso (Not winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor))) OrElse _
		((winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)) AndAlso (Not winProps.QV117_ColorFinish_PaintColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q117_ColorFinish_PaintColor)) AndAlso (Not winProps.QV117_ColorFinish_PaintColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q117_ColorFinish_PaintColor))) _
		 Then
			' Example: paint "Exterior" with a visible Q89 of any other color reaches this call.
			ApplyRuleBasedLimitations_R90231(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
	End Sub
#End Region

#Region "Rule 90233: Black Color Finish must include Black Interior Hardware"
	''' <summary>
	''' Adds a lock-color limitation when the visible lock color is none of the six black-exterior
	''' variants and the visible mortise-handle paint answer is "No", using message 90234 for
	''' English and 90235 for French.
	''' </summary>
	<JitInPKCaching()>
	Private Sub ApplyRuleBasedLimitations_R90233(ByVal SourceCommon As WeltaRia.MIREVELCommon, _
												ByVal gaProps As GeneratedScript_CalcLimitations.GrilleAppInfo_LIM, _
												ByVal wrapProps As GeneratedScript_CalcLimitations.WrapInfo_LIM, _
												ByVal winProps As GeneratedScript_CalcLimitations.WindowInfo_LIM, _
												ByVal wsProps As GeneratedScript_CalcLimitations.WindowSetInfo_LIM, _
												ByVal wgProps As GeneratedScript_CalcLimitations.WindowGroupInfo_LIM)
		' The same seven-clause test appears again below for the French branch; a change to the
		' color list must be made in both places to keep the two languages consistent.
		If (Not winProps.QV97_Hardware_LockColorAnswer = "Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Black Ext Black Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Black Ext Black Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) Then
			' Shares the IsEnglish cache with rule 74302, so whichever rule runs first for this
			' window decides when CustomCondition is called.
			If winProps.CFNotSet_IsEnglish Then winProps.CF_IsEnglish = CustomCondition("IsEnglish", New WeltaRia.PKLibrary.NonCS_CalcLimitations.CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
			If winProps.CF_IsEnglish Then
				' The limitation is anchored on the lock-color question, and the handle question
				' is added only as a second source below.
				Dim MyLimitation As WeltaRia.Limitations = CreateLimitation(Me.GetRuleMessage_90234, 3, 0, winProps.Q97_Hardware_LockColor)
				' Registering both questions lets the limitation refer to either answer that
				' caused it, since changing either one can clear the condition.
				MyLimitation.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q97_Hardware_LockColor, winProps.Q118_ColorFinish_PaintMortiseHandle})
				' Same duplicate guard as the other rules; the English and French messages are
				' separate limitations, so both can be added when both conditions hold.
				If Not SourceCommon.LimitationErrors.Contains(MyLimitation) Then SourceCommon.LimitationErrors.Add(MyLimitation)
			End If
		End If
		If (Not winProps.QV97_Hardware_LockColorAnswer = "Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Black Ext Black Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Euro Black Ext Black Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Contemporary Black Ext White Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(Not winProps.QV97_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int" AndAlso IsVisible(winProps.Q97_Hardware_LockColor)) AndAlso _
		(winProps.QV118_ColorFinish_PaintMortiseHandleAnswer = "No" AndAlso IsVisible(winProps.Q118_ColorFinish_PaintMortiseHandle)) Then
			' IsFrench is computed lazily here, and only after the color test has passed.
			If winProps.CFNotSet_IsFrench Then winProps.CF_IsFrench = CustomCondition("IsFrench", New WeltaRia.PKLibrary.NonCS_CalcLimitations.CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
			If winProps.CF_IsFrench Then
				' Uses the same numeric arguments and anchor question as the English branch, with
				' message 90235.
				Dim MyLimitation As WeltaRia.Limitations = CreateLimitation(Me.GetRuleMessage_90235, 3, 0, winProps.Q97_Hardware_LockColor)
				MyLimitation.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q97_Hardware_LockColor, winProps.Q118_ColorFinish_PaintMortiseHandle})
				' Appends to the same shared LimitationErrors list as every other rule in this
				' class.
				If Not SourceCommon.LimitationErrors.Contains(MyLimitation) Then SourceCommon.LimitationErrors.Add(MyLimitation)
			End If
		End If
	End Sub
#End Region


#End Region

End Class
