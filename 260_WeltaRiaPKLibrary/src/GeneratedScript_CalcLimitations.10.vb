' Adds information-only limitations to a window's limitation list when its paint, base color,
' hardware, glass and series answers fall into certain combinations. Every rule comes as a pair of
' twins with identical answer tests: one is gated on the IsEnglish custom condition and the other
' on IsFrench, and each reports its own message. A single method runs all the rules in a fixed
' order. Each rule compares answer strings and question visibility taken from winProps, then
' checks a language condition that CustomCondition computes once and caches on winProps behind a
' not-set flag. A matching rule builds a limitation with a message, level and anchor question,
' attaches its source questions, and adds it to SourceCommon.LimitationErrors unless Contains
' already finds it there.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface
Imports WeltaRia.COMInterface
Imports WeltaRia.Definitions
Imports WeltaRia.PKCommand.BusinessLogic
Imports WeltaRia.JITDefinitions
Imports WeltaRia.COMJITDefinitions
Imports System.Runtime.InteropServices

Partial Public Class GeneratedScript_CalcLimitations
    Inherits WeltaRia.PKLibrary.NonCS_CalcLimitations

	''' <summary>
	''' Every rule is evaluated on each call, because none of them returns early, so one pass can
	''' add several limitations. SourceCommon receives the results, and winProps supplies both the
	''' answers and the language cache flags. wgProps, wrapProps and wsProps are read only to fill
	''' each CustomWindowLimitationConditionParam. The only state this method itself writes is the
	''' cached language values and flags on winProps and the entries added to
	''' SourceCommon.LimitationErrors.
	''' </summary>
	<WeltaRia.JitInPKCaching()>
	Private Sub ApplyRuleBasedLimitations_S5(ByVal SourceCommon As MIREVELCommon _
			, ByVal gaProps As GrilleAppInfo_LIM _
			, ByVal wrapProps As WrapInfo_LIM _
			, ByVal winProps As WindowInfo_LIM _
			, ByVal wsProps As WindowSetInfo_LIM _
			, ByVal wgProps As WindowGroupInfo_LIM)

		' Every rule reuses this flag. Each rule starts with a plain assignment, so no result
		' carries over from the previous rule. Inside a rule, each "If Not bMatch Then" step
		' depends on the value the previous alternative left here.
		Dim bMatch As Boolean

		' This is the first alternative of the English rule: the base color is anything but White
		' #141, the paint is the same inside and out, and both questions are visible. The VB "="
		' and "<>" operators on strings treat Nothing as an empty string, so a Nothing base color
		' answer still counts as different from White #141. AndAlso stops at the first false term,
		' so IsVisible is called only after the answer comparisons before it have passed.
		bMatch = (winProps.QV88_BaseColor_BaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q88_BaseColor_BaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
		' The language condition is checked only once the answer terms match. CustomCondition is
		' therefore never called for a window that fails the answer tests of every rule.
		If bMatch Then
			' While this flag is True, CF_IsEnglish is treated as not yet computed. The first rule
			' that needs it computes it and clears the flag. Every later rule in this call, and
			' any later call with the same winProps, then reuses the stored value. The value is
			' stored before the flag is cleared, so if CustomCondition throws, the flag stays True
			' and the next attempt recomputes.
			If winProps.CFNotSet_IsEnglish Then
				' The parameter object bundles the window group, wrap, window set and window for
				' the named condition. The result lives on winProps, so all the English rules
				' below share it.
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			' A False language value turns a matching answer combination back into no match, and
			' control then falls through to the next alternative.
			bMatch = winProps.CF_IsEnglish
		End If
		' The alternatives are joined by OR: each one is tested only when the one before it did
		' not match. Every alternative of a rule is gated by the same cached condition, so the net
		' test is (any alternative's answer terms) AND IsEnglish. Trace: paint is "Yes (Exterior
		' and Interior Different)", the base color is not White #141, both questions are visible
		' and IsEnglish is True. The first alternative fails on paint, this one matches, and the
		' limitation below is added.
		If Not bMatch Then
			bMatch = (winProps.QV88_BaseColor_BaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q88_BaseColor_BaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		' This rule's action is an information-only limitation at Unit level. It is anchored on
		' the paint question and lists paint and base color as its source questions.
		If bMatch Then
			' The limitation object is built whenever the rule matches, even if an equal one is
			' already in the list. It is added only when Contains does not find it, so whether a
			' repeated run adds a second entry depends on how Contains compares Limitations.
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_60951(), LimitationLevels.Unit, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q88_BaseColor_BaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the French twin of the rule above: the answer terms are identical, but it is
		' gated on IsFrench and reports a different message. The two twins are evaluated
		' independently, so a window for which both conditions are True gets both messages.
		bMatch = (winProps.QV88_BaseColor_BaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q88_BaseColor_BaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If Not bMatch Then
			bMatch = (winProps.QV88_BaseColor_BaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q88_BaseColor_BaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		' The French limitation has the same level, anchor and source questions as its English
		' twin; only the message differs.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_60953(), LimitationLevels.Unit, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q88_BaseColor_BaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This rule covers series 19 with exterior-only paint and an exterior color that is one of
		' the three gentek answers tried in this chain (black, then slate, then commercial brown).
		' The paint and exterior color questions must both be visible.
		bMatch = (winProps.iSeriesID = 19) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-23 gentek black") AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		If Not bMatch Then
			' The second alternative differs from the first only in the exterior color string; the
			' third alternative below does the same with the commercial brown answer.
			bMatch = (winProps.iSeriesID = 19) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-33 gentek slate") AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		If Not bMatch Then
			bMatch = (winProps.iSeriesID = 19) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown") AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		' This limitation is at Sash level, unlike the Unit-level paint rules above. Its anchor
		' and first source question is Q90, which none of the three alternatives tests. Paint and
		' exterior color follow it as further source questions.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_75981(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q90_BaseColor_ExteriorAluminumBaseColor) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q90_BaseColor_ExteriorAluminumBaseColor, winProps.Q16_ColorFinish_Paint, winProps.Q89_ColorFinish_ExteriorColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the French twin of the series 19 rule. A window that matched the English rule
		' above reaches the IsFrench check here with the same answers, so only the French
		' condition decides the outcome.
		bMatch = (winProps.iSeriesID = 19) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-23 gentek black") AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If Not bMatch Then
			bMatch = (winProps.iSeriesID = 19) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-33 gentek slate") AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		If Not bMatch Then
			bMatch = (winProps.iSeriesID = 19) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint) AndAlso (winProps.QV89_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown") AndAlso IsVisible(winProps.Q89_ColorFinish_ExteriorColor)
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		' The French limitation has the same Sash level, Q90 anchor and source questions as the
		' English one.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_75982(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q90_BaseColor_ExteriorAluminumBaseColor) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q90_BaseColor_ExteriorAluminumBaseColor, winProps.Q16_ColorFinish_Paint, winProps.Q89_ColorFinish_ExteriorColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' The exterior aluminum base color must be none of the three listed whites and its
		' question must be visible, with paint the same inside and out. The next two alternatives
		' differ only in the paint answer (Different, then Exterior), so the chain accepts exactly
		' three paint answers. Trace: with Q91 set to "White #137 (Cream)", the third term fails
		' in every alternative, and no limitation is added whatever the paint answer is.
		bMatch = (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		If Not bMatch Then
			bMatch = (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		If Not bMatch Then
			' This last alternative accepts exterior-only paint. "Interior" alone is not among the
			' accepted paint answers here.
			bMatch = (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		' Unit level, anchored on paint, with paint and the exterior aluminum base color as the
		' source questions.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_60954(), LimitationLevels.Unit, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q91_BaseColor_ExteriorAluminumBaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the French twin of the exterior aluminum rule, with the same three excluded
		' whites and the same three accepted paint answers.
		bMatch = (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If Not bMatch Then
			bMatch = (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		If Not bMatch Then
			bMatch = (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		' This adds the French message for the exterior aluminum rule, with the same level, anchor
		' and source questions.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_60955(), LimitationLevels.Unit, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q91_BaseColor_ExteriorAluminumBaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the interior aluminum version of the rule. It excludes two whites instead of
		' three, and its third alternative accepts interior-only paint instead of exterior-only.
		bMatch = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		If Not bMatch Then
			' This alternative lists the two exclusions in the other order. Both must hold, so the
			' order does not change the result, though it does change which IsVisible call
			' short-circuits first.
			bMatch = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		If Not bMatch Then
			' This alternative needs the whole paint answer to be exactly "Interior". The
			' substring tests further down accept any paint answer that contains the word.
			bMatch = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		' Unit level, anchored on paint, with the interior aluminum base color as the second
		' source question.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_60961(), LimitationLevels.Unit, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q92_BaseColor_InteriorAluminumBaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the French twin of the interior aluminum rule. Its three alternatives test the
		' same answers as the English chain above.
		bMatch = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If Not bMatch Then
			bMatch = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		If Not bMatch Then
			bMatch = (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer <> "White #141") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor) AndAlso (winProps.QV16_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		' This adds the French message for the interior aluminum rule.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_60962(), LimitationLevels.Unit, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q92_BaseColor_InteriorAluminumBaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This rule covers sliding units with a security bar and any paint answer that mentions
		' Interior. No visibility is tested. IsNullOrEmpty comes first so that IndexOf is never
		' called on Nothing, which would throw. IndexOf with InvariantCultureIgnoreCase finds the
		' word anywhere and in any case. For example, an sPType of "Double sliding" matches. The
		' paint answers "Interior", "Yes (Exterior and Interior Same)" and "Yes (Exterior and
		' Interior Different)" all match, but "Exterior" does not.
		bMatch = Not String.IsNullOrEmpty(winProps.sPType) AndAlso (winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV93_Hardware_SecurityBarAnswer = "Security Bar") AndAlso Not String.IsNullOrEmpty(winProps.QV16_ColorFinish_PaintAnswer) AndAlso (winProps.QV16_ColorFinish_PaintAnswer.IndexOf("Interior", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		' Sash level, anchored on the security bar question, with paint as the second source
		' question.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_57852(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q93_Hardware_SecurityBar) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q93_Hardware_SecurityBar, winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This French twin of the security bar rule follows the English one.
		bMatch = Not String.IsNullOrEmpty(winProps.sPType) AndAlso (winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV93_Hardware_SecurityBarAnswer = "Security Bar") AndAlso Not String.IsNullOrEmpty(winProps.QV16_ColorFinish_PaintAnswer) AndAlso (winProps.QV16_ColorFinish_PaintAnswer.IndexOf("Interior", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_57851(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q93_Hardware_SecurityBar) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q93_Hardware_SecurityBar, winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' In this footlock pair, the French rule comes before its English twin. Its first
		' alternative requires a sliding unit, a footlock, and paint that contains Interior.
		bMatch = Not String.IsNullOrEmpty(winProps.sPType) AndAlso (winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV94_Hardware_FootlockAnswer = "Footlock") AndAlso Not String.IsNullOrEmpty(winProps.QV16_ColorFinish_PaintAnswer) AndAlso (winProps.QV16_ColorFinish_PaintAnswer.IndexOf("Interior", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If Not bMatch Then
			' The second alternative drops the paint test and instead requires a base color other
			' than White #141, with no visibility check. Trace: sPType contains "Sliding",
			' footlock is chosen, paint is "No" and the base color is Nothing. The first
			' alternative fails because "No" does not contain Interior. Nothing compares unequal
			' to White #141, so this alternative matches when IsFrench is True.
			bMatch = Not String.IsNullOrEmpty(winProps.sPType) AndAlso (winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV88_BaseColor_BaseColorAnswer <> "White #141") AndAlso (winProps.QV94_Hardware_FootlockAnswer = "Footlock")
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		' The source questions are footlock, paint and base color, which are the answers the two
		' alternatives read.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_57853(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q94_Hardware_Footlock) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q94_Hardware_Footlock, winProps.Q16_ColorFinish_Paint, winProps.Q88_BaseColor_BaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the English twin of the footlock rule, with the same two alternatives.
		bMatch = Not String.IsNullOrEmpty(winProps.sPType) AndAlso (winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV94_Hardware_FootlockAnswer = "Footlock") AndAlso Not String.IsNullOrEmpty(winProps.QV16_ColorFinish_PaintAnswer) AndAlso (winProps.QV16_ColorFinish_PaintAnswer.IndexOf("Interior", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		If Not bMatch Then
			bMatch = Not String.IsNullOrEmpty(winProps.sPType) AndAlso (winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV88_BaseColor_BaseColorAnswer <> "White #141") AndAlso (winProps.QV94_Hardware_FootlockAnswer = "Footlock")
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		' This adds the English footlock message, with the same level, anchor and source questions
		' as the French one.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_57855(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q94_Hardware_Footlock) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q94_Hardware_Footlock, winProps.Q16_ColorFinish_Paint, winProps.Q88_BaseColor_BaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' Under the default Option Compare Binary, "=" is exact and case-sensitive, so the glass
		' answer must match character for character, including "TIlt". The answer comes from QV95,
		' while the limitation is keyed to Q47. Like the French rule below, this rule requires
		' Q95 to be visible.
		bMatch = (winProps.QV95_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") AndAlso IsVisible(winProps.Q95_Glass_GlassType) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No")
		' The paint test rejects only "No" and the literal answer "Unanswered". Any other paint
		' answer, including Nothing, passes.
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_57861(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q47_Glass_GlassType) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q47_Glass_GlassType, winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This rule requires IsVisible(Q95), as the English rule above does, so neither rule
		' matches a unit with Q95 hidden.
		bMatch = (winProps.QV95_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") AndAlso IsVisible(winProps.Q95_Glass_GlassType) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No")
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		' This adds the French glass message, with the same Q47 anchor and source questions as the
		' English one.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_60959(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q47_Glass_GlassType) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q47_Glass_GlassType, winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This rule covers series 1 with any paint answer other than "No" or the literal
		' "Unanswered". A Nothing answer compares as an empty string, so it passes both inequality
		' tests. No visibility is checked. The French rule comes before its English twin here.
		bMatch = (winProps.iSeriesID = 1) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered")
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If bMatch Then
			' Only paint is listed as a source question, because the series value is not a
			' question.
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_84339(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the English twin of the series 1 rule, and it reuses the cached IsEnglish value
		' if an earlier rule already computed it.
		bMatch = (winProps.iSeriesID = 1) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered")
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_58592(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This rule also excludes paint that is the same inside and out, and its second
		' alternative extends it to series 18. Trace: series 18 with paint "Exterior". The first
		' alternative fails on the series, the second matches, and if IsEnglish is True the
		' message from GetRuleMessage_59308 is added.
		bMatch = (winProps.iSeriesID = 1) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)")
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		If Not bMatch Then
			bMatch = (winProps.iSeriesID = 18) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)")
			If bMatch Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsEnglish = False
				End If
				bMatch = winProps.CF_IsEnglish
			End If
		End If
		' Sash level, with paint as the anchor and the only source question.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_59308(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the French twin of the series 1 or 18 rule, with the same three paint
		' exclusions.
		bMatch = (winProps.iSeriesID = 1) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)")
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If Not bMatch Then
			bMatch = (winProps.iSeriesID = 18) AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "No") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winProps.QV16_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)")
			If bMatch Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
					winProps.CFNotSet_IsFrench = False
				End If
				bMatch = winProps.CF_IsFrench
			End If
		End If
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_59309(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This rule covers series 18 whose exterior aluminum base color is exactly "Black
		' (K-90421)" and whose interior aluminum base color is exactly "Commercial Brown
		' (K-7390)", with both questions visible.
		bMatch = (winProps.iSeriesID = 18) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor)
		If bMatch Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			bMatch = winProps.CF_IsEnglish
		End If
		' The limitation is anchored on paint although this rule does not test paint. The two
		' aluminum base color questions are added after it as source questions.
		If bMatch Then
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_82848(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q91_BaseColor_ExteriorAluminumBaseColor, winProps.Q92_BaseColor_InteriorAluminumBaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If

		' This is the French twin of the series 18 color rule and the last rule.
		bMatch = (winProps.iSeriesID = 18) AndAlso (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor) AndAlso (winProps.QV92_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)") AndAlso IsVisible(winProps.Q92_BaseColor_InteriorAluminumBaseColor)
		If bMatch Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			bMatch = winProps.CF_IsFrench
		End If
		If bMatch Then
			' This adds the last French message. The method then returns without any further
			' result.
			Dim oLimit As Limitations = CreateLimitation(GetRuleMessage_82847(), LimitationLevels.Sash, LimitationTypes.InformationOnly, winProps.Q16_ColorFinish_Paint) : oLimit.SetSourceWindowQuestions(New Question(){winProps.Q16_ColorFinish_Paint, winProps.Q91_BaseColor_ExteriorAluminumBaseColor, winProps.Q92_BaseColor_InteriorAluminumBaseColor}) : If Not SourceCommon.LimitationErrors.Contains(oLimit) Then SourceCommon.LimitationErrors.Add(oLimit)
		End If
	End Sub

End Class
