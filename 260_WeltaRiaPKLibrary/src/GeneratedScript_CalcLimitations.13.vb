' Checks a window's frame width against fixed thresholds and, when one is exceeded, adds a
' window-level frame-width limitation to SourceCommon.LimitationErrors, once under the IsFrench
' custom condition and once under IsEnglish, each with its own rule message. Every check reads its
' data from winProps and calls CustomCondition only when that language result is not yet cached on
' winProps. The CFNotSet_IsFrench and CFNotSet_IsEnglish flags are therefore state shared by all
' these rules for the same window. The first four methods test only the in-swing wood product type
' and a width. ApplyRuleBasedLimitations_R66169 routes by series ID to other rule methods, among
' them ApplyRuleBasedLimitations_R67111, whose thresholds depend on the operating-panel and
' internal-options answers.
Option Strict Off
Option Explicit On

Imports System.Diagnostics.CodeAnalysis
Imports WeltaRia.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia.ClassLibrary.CodeReview
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization


Partial Public Class GeneratedScript_CalcLimitations
	Inherits NonCS_CalcLimitations


	''' <summary>
	''' Wood and Clad Wood: If frame width is greater than 94.125 active FRANCAIS + 1.625 A0737-1321.777 5745 IDS_A159LIM_5795,  insert: FRAME WIDTH LIMIT
	''' </summary>
	<JitInPKCaching()> Private Sub ApplyRuleBasedLimitations_R88509(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		' lim is reused for each message built in this method; it only holds the most recent
		' limitation until it is added to the list.
		Dim lim As Limitations
		' The comparison is strictly greater, so a width of exactly 94.125 adds nothing while
		' 94.13 passes. The product type is tested first, so other product types never reach the
		' language condition.
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 94.125 Then
			' A set CFNotSet_IsFrench means the IsFrench result has not been worked out for this
			' window yet. Once it is cleared, this rule and later rules reuse CF_IsFrench instead
			' of calling CustomCondition again.
			If winProps.CFNotSet_IsFrench Then
				' CustomCondition receives the window group, wrap, window set and window in one
				' parameter object, taken from the info objects passed in.
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				' The flag is cleared only after the answer is stored, so no later rule on this
				' winProps can read CF_IsFrench before it holds a result.
				winProps.CFNotSet_IsFrench = False
			End If
			' A false IsFrench result adds nothing here. The IsEnglish block below is still
			' checked on its own, so both, one or neither message can be added.
			If winProps.CF_IsFrench Then
				' The limitation carries winProps.D38_FrameWidthFree, not the numeric DV84 value
				' tested above. GetRuleMessage_88508 serves the IsFrench branch, and
				' GetRuleMessage_88507 serves the IsEnglish branch.
				lim = CreateLimitation(GetRuleMessage_88508(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				' If Contains already finds an equal limitation in the list, nothing is added.
				' What counts as equal depends on how Limitations compares.
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		'Wood and Clad Wood: If frame width is greater than 94.125 active ENGLISH + 1.625 A0737-1006.777 5744 IDS_A159LIM_5794,  insert: FRAME WIDTH LIMIT
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 94.125 Then
			' This uses the same caching as the IsFrench check but with its own flag pair, so
			' working out one language never marks the other as known.
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_88507(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
	End Sub

	''' <summary>
	''' Wood and Clad Wood: If frame width is greater than 94.25 active FRANCAIS + 1.75 A0737-1321.777 2137 5.591 IDS_A159LIM_2207,  insert: FRAME WIDTH LIMIT
	''' </summary>
	<JitInPKCaching()> Private Sub ApplyRuleBasedLimitations_R80495(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		Dim lim As Limitations
		' This threshold is one eighth above the 94.125 rule in ApplyRuleBasedLimitations_R88509.
		' A width of 94.2 meets that rule but not this one, and any width above 94.25 meets both.
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 94.25 Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			' If an earlier rule already worked out IsFrench for this window, this reads the
			' cached result without calling CustomCondition.
			If winProps.CF_IsFrench Then
				lim = CreateLimitation(GetRuleMessage_80494(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		'Wood and Clad Wood: If frame width is greater than 94.25 active ENGLISH + 1.75 A0737-1006.777 2136 5.591 IDS_A159LIM_2206,  insert: FRAME WIDTH LIMIT
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 94.25 Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_80493(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
	End Sub

	''' <summary>
	''' Wood and Clad Wood: If frame width is greater than 119.875 active FRANCAIS + 1.625 A0737-1321.777 5745 IDS_A159LIM_5797,  insert: FRAME WIDTH LIMIT
	''' </summary>
	<JitInPKCaching()> Private Sub ApplyRuleBasedLimitations_R88512(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		Dim lim As Limitations
		' This threshold is one eighth below the 120 in ApplyRuleBasedLimitations_R80492, so a
		' width of 119.9 meets this condition but not that one.
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 119.875 Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				' The message numbers do not follow the rule number: the IsFrench branch uses
				' 85173 and the IsEnglish branch uses 85174.
				lim = CreateLimitation(GetRuleMessage_85173(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		'Wood and Clad Wood: If frame width is greater than 119.875 active ENGLISH + 1.625 A0737-1006.777 5744 IDS_A159LIM_5796,  insert: FRAME WIDTH LIMIT
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 119.875 Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_85174(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
	End Sub

	''' <summary>
	''' Wood and Clad Wood: If frame width is greater than 120 active FRANCAIS + 2.25 A0737-1321.777 2139 5.591 IDS_A159LIM_5904,  insert: FRAME WIDTH LIMIT
	''' </summary>
	<JitInPKCaching()> Private Sub ApplyRuleBasedLimitations_R80492(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		Dim lim As Limitations
		' Only widths strictly above 120 qualify; exactly 120 adds nothing.
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 120 Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				lim = CreateLimitation(GetRuleMessage_88511(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		'Wood and Clad Wood: If frame width is greater than 120 active ENGLISH + 2.25 A0737-1006.777 2138 5.591 IDS_A159LIM_5903,  insert: FRAME WIDTH LIMIT
		If winProps.iPType = ProductTypes.PT_303_InSwingWood AndAlso winProps.DV84_FrameWidthValue > 120 Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_88510(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
	End Sub

	'Refactored from Sales Coordinator Limitations
	<JitInPKCaching()> Private Sub ApplyRuleBasedLimitations_R66169(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		' Series: Clad Wood (5), Wood (4)
		If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 Then
			' The series lists in the four branches do not overlap, so a window reaches at most
			' one of the four rule methods. A series ID outside every list gets none of them.
			ApplyRuleBasedLimitations_R67111(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
		' Series: Swing Door - Wood (21), Swing Door - Clad Wood (22)
		If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
			' All six info objects are passed through unchanged, so the called rule sees and
			' updates the same cached language results on winProps.
			ApplyRuleBasedLimitations_R88514(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
		' Series: Wood Casement (2), 5000 PA OPT Clad Casement (19), Clad Casement (6)
		If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 Then
			ApplyRuleBasedLimitations_R67112(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
		' Series: Patio Door - Wood (24), Patio Door - Clad Wood (23)
		If winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 Then
			ApplyRuleBasedLimitations_R88523(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
	End Sub

	'Refactored from Sales Coordinator Limitations
	<JitInPKCaching()> Private Sub ApplyRuleBasedLimitations_R67111(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		' Six condition blocks follow, each requiring Q108 to be visible, so a window whose Q108
		' is hidden gets nothing from this method whatever its width. The answer tests split
		' windows into four groups (center-panel or not, internal-only "Yes" or not), and each
		' group has exactly one threshold.
		Dim lim As Limitations
		' In this group the operating-panel answer is neither center-panel value and the
		' internal-only answer is anything but "Yes", and the limit is 140. For example, width 150
		' with a non-center answer and internal-only "No" qualifies here but not in the 175.8125
		' blocks.
		If winProps.DV84_FrameWidthValue > 140 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				lim = CreateLimitation(GetRuleMessage_57865(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				' Q108 and Q37 are attached to the limitation because their answers selected this
				' threshold.
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		' The condition repeats the one above, this time for the IsEnglish message. Thanks to the
		' cache, CustomCondition runs at most once per language for this winProps.
		If winProps.DV84_FrameWidthValue > 140 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_66172(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		' With internal-only answered "Yes" the limit rises to 175.8125, and the 140 blocks no
		' longer apply. Width 150 then adds nothing, while 176 adds these messages.
		If winProps.DV84_FrameWidthValue > 175.8125 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				lim = CreateLimitation(GetRuleMessage_86718(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		If winProps.DV84_FrameWidthValue > 175.8125 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_86717(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		' AndAlso binds tighter than OrElse, so this reads as (above 141.5, answer Center Panel
		' Operating Left, visible, internal-only not "Yes") OrElse the same with Center Panel
		' Operating Right. Width 141 with Left and "No" adds nothing; 142 goes on to both language
		' checks.
		If winProps.DV84_FrameWidthValue > 141.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.DV84_FrameWidthValue > 141.5 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				lim = CreateLimitation(GetRuleMessage_66592(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
			' The English message for this limit is added by its own language check.
			If winProps.CFNotSet_IsEnglish Then
				' This is reached only inside the center-panel width condition, so for widths at
				' or below 141.5 in that group IsEnglish is not worked out here.
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_66593(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
		' This is the center-panel counterpart of the 175.8125 rule. With internal-only "Yes" the
		' limit is 177.25, so 177 adds nothing and 177.3 adds the message for whichever language
		' conditions hold.
		If winProps.DV84_FrameWidthValue > 177.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" OrElse winProps.DV84_FrameWidthValue > 177.25 AndAlso winProps.QV108_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q108_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				lim = CreateLimitation(GetRuleMessage_86720(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
			' This runs whether or not IsFrench held, so a window can receive both messages from
			' this one block.
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
				winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				lim = CreateLimitation(GetRuleMessage_86719(), LimitationLevels.Window, LimitationTypes.FrameWidth, winProps.D38_FrameWidthFree)
				lim.SetSourceWindowQuestions(New Question() {winProps.Q108_UnitType_OperatingPanelExteriorView, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly})
				If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)
			End If
		End If
	End Sub

End Class
