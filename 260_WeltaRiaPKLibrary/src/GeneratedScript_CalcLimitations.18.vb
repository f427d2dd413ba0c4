' Checks a window's answers against frame-width and jamb-width limits. For each rule that fails,
' it records a Catastrophic error Limitation in SourceCommon.LimitationErrors, with separate
' English and French messages. Every rule tests the window's values and question visibility first,
' and only then resolves the language through CustomCondition. That result is cached on winProps
' in CF_IsEnglish or CF_IsFrench, and the matching CFNotSet flag is cleared, so each language
' condition runs at most once per window across all these methods. R89801 picks R89803 or R89804
' from the InternalOnly answer, while R86712 and R86713 test the frame width directly.
Option Strict Off
Option Explicit On

Imports WeltaRia.CommonLibrary
Partial Public Class GeneratedScript_CalcLimitations
	Inherits NonCS_CalcLimitations
	'-----------------------------------------------------------------------------
#Region "Window Level - Rule Based Limitations"
	''' <summary>
	''' Caps frame width by the InternalOnly answer: above 138.4375 when the answer is anything but
	''' "Yes", or above 174.1875 when it is "Yes" and the question is visible. For example, a width
	''' of 150 with "No" fails the first pair of rules. A width of 150 with a visible "Yes" passes,
	''' and only something like 180 fails. French and English are checked separately, so a window
	''' for which both conditions hold gets both messages.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub ApplyRuleBasedLimitations_R86712(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		' Rule 66178: Maximum Exterior Trim Width when InternalOnly <> Yes Length:   /   Width: <= 138 7/16"
		
		If winProps.DV84_FrameWidthValue > 138.4375 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			
			' Resolve IsFrench only while it is still unset; the flag is cleared on the same line,
			' so later rules here and in the other methods reuse the cached value instead of
			' calling CustomCondition again.
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				' The error is attached to D38_FrameWidthFree and lists Q37 as its source
				' question, the InternalOnly answer that chose which width limit applies.
				Dim LRC_frenchPJM As Limitations = Me.CreateLimitation(GetRuleMessage_66178, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_frenchPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_frenchPJM) Then SourceCommon.LimitationErrors.Add(LRC_frenchPJM)
			End If
			
		End If
		
		' Rule 86710: Maximum Exterior Trim Width when InternalOnly = Yes Length:   /   Width: <= 174 3/16"
		
		If winProps.DV84_FrameWidthValue > 174.1875 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso IsVisible(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly) Then
			
			' Reached only when the InternalOnly question is visible and answered "Yes". A hidden
			' question answered "Yes" passes both the 138.4375 and the 174.1875 checks, so no rule
			' in this method fires for it.
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				' Same anchor and source question as rule 66178, so the two width limits are told
				' apart only by their messages.
				Dim LRC_frenchPJM As Limitations = Me.CreateLimitation(GetRuleMessage_86710, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_frenchPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_frenchPJM) Then SourceCommon.LimitationErrors.Add(LRC_frenchPJM)
			End If
			
		End If
		
		' Rule 66177: Maximum Exterior Trim Width when InternalOnly <> Yes Length:   /   Width: <= 138 7/16"
		
		If winProps.DV84_FrameWidthValue > 138.4375 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			
			' English pair of the same two limits. IsEnglish is cached separately from IsFrench,
			' so the first English rule to match makes the only CustomCondition call for it.
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				Dim LRC_englishPJM As Limitations = Me.CreateLimitation(GetRuleMessage_66177, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_englishPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_englishPJM) Then SourceCommon.LimitationErrors.Add(LRC_englishPJM)
			End If
			
		End If
		
		' Rule 86714: Maximum Exterior Trim Width when InternalOnly = Yes Length:   /   Width: <= 174 3/16"
		
		If winProps.DV84_FrameWidthValue > 174.1875 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso IsVisible(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly) Then
			
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				Dim LRC_englishPJM As Limitations = Me.CreateLimitation(GetRuleMessage_86714, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_englishPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_englishPJM) Then SourceCommon.LimitationErrors.Add(LRC_englishPJM)
			End If
			
		End If
	End Sub

	''' <summary>
	''' Lower width caps than R86712 for the same InternalOnly split: above 94 when the answer is
	''' not "Yes", above 120 when it is. A width of 100 with "No" fails here (100 &gt; 94) but
	''' passes R86712 (100 &lt;= 138.4375). A width of 140 with "No" fails the rules of both
	''' methods, and each adds its own message.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub ApplyRuleBasedLimitations_R86713(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		' Rule 58509: Maximum Exterior Trim Width without Cladding Attachment Flange (InternalOnly = No) Length:   /   Width: <= 94"
		
		If winProps.DV84_FrameWidthValue > 94 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			
			' If an earlier rule already resolved IsFrench for this window, the cached value is
			' used and CustomCondition is not called.
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				Dim LRC_frenchPJM As Limitations = Me.CreateLimitation(GetRuleMessage_58509, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_frenchPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_frenchPJM) Then SourceCommon.LimitationErrors.Add(LRC_frenchPJM)
			End If
			
		End If
		
		' Rule 83696: Maximum Exterior Trim Width with Cladding Attachment Flange (InternalOnly = Yes) Length:   /   Width: <= 120" <= 3048 mm
		
		If winProps.DV84_FrameWidthValue > 120 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
			
			' The "Yes" branch here does not call IsVisible, so a hidden InternalOnly question
			' answered "Yes" still gets the 120 limit, unlike the 174.1875 rules in R86712.
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
			End If
			If winProps.CF_IsFrench Then
				Dim LRC_frenchPJM As Limitations = Me.CreateLimitation(GetRuleMessage_83696, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_frenchPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_frenchPJM) Then SourceCommon.LimitationErrors.Add(LRC_frenchPJM)
			End If
			
		End If
		
		' Rule 58510: Maximum Exterior Trim Width without Cladding Attachment Flange (InternalOnly = No) Length:   /   Width: <= 94"
		
		If winProps.DV84_FrameWidthValue > 94 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			
			' The English counterparts use the same thresholds; a window whose IsFrench and
			' IsEnglish conditions are both true receives messages 58509 and 58510 alike.
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				Dim LRC_englishPJM As Limitations = Me.CreateLimitation(GetRuleMessage_58510, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_englishPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_englishPJM) Then SourceCommon.LimitationErrors.Add(LRC_englishPJM)
			End If
			
		End If
		
		' Rule 83697: Maximum Exterior Trim Width with Cladding Attachment Flange (InternalOnly = Yes) Length:   /   Width: <= 120" <= 3048 mm
		
		If winProps.DV84_FrameWidthValue > 120 AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
			
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
			End If
			If winProps.CF_IsEnglish Then
				Dim LRC_englishPJM As Limitations = Me.CreateLimitation(GetRuleMessage_83697, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.D38_FrameWidthFree)
				LRC_englishPJM.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
				
				If Not SourceCommon.LimitationErrors.Contains(LRC_englishPJM) Then SourceCommon.LimitationErrors.Add(LRC_englishPJM)
			End If
			
		End If
	End Sub

	''' <summary>
	''' Dispatches the jamb-width minimum rules: a visible InternalOnly question answered other than
	''' "Yes" goes to R89803, and a visible "Yes" goes to R89804. When the question is hidden,
	''' neither runs, so no jamb limitation is raised whatever the jamb answers are.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub ApplyRuleBasedLimitations_R89801(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		If winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso IsVisible(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly) Then
			ApplyRuleBasedLimitations_R89803(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
		
		If winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso IsVisible(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly) Then
			ApplyRuleBasedLimitations_R89804(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
		End If
	End Sub

	''' <summary>
	''' Applies the 6.625 minimum for the not-InternalOnly case. The English block and the French
	''' block each try six alternatives in turn. Each alternative is a visible custom jamb width
	''' below 6.625, or a visible standard 4 5/8 jamb answer, combined with a visible Black, White
	''' or Commercial Brown exterior aluminum color. The net result of each block is (any
	''' alternative matches) And the language condition.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub ApplyRuleBasedLimitations_R89803(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		' Rule 89800: Minimum Frame Width When Custom Jamb is selected Length:   /   Width: >= 6 5/8"   /   >= 168.275 mm
		
		Dim bRuleApplies As Boolean = winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
		' The language is resolved only after an alternative's answer checks pass, so a window
		' matching none of them never calls CustomCondition for IsEnglish here.
		If bRuleApplies Then
			If winProps.CFNotSet_IsEnglish Then
				winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
			End If
			' If IsEnglish is False, bRuleApplies drops back to False and the following
			' alternatives are still tried. They reuse the cached flag and can only yield False
			' again, so the outcome is the same as stopping here.
			bRuleApplies = winProps.CF_IsEnglish
		End If
		If Not bRuleApplies Then
			' Example: a custom jamb of 6.5 with White. The Black alternative failed, 6.5 < 6.625
			' holds, so this one matches. A value of exactly 6.625 is not below the limit and
			' matches no custom-jamb alternative.
			bRuleApplies = winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
				End If
				bRuleApplies = winProps.CF_IsEnglish
			End If
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
				End If
				bRuleApplies = winProps.CF_IsEnglish
			End If
		End If
		If Not bRuleApplies Then
			' The standard-jamb alternatives test no numeric width; the answer must equal the
			' option string exactly, including the doubled quote that encodes the inch mark.
			bRuleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
				End If
				bRuleApplies = winProps.CF_IsEnglish
			End If
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
				End If
				bRuleApplies = winProps.CF_IsEnglish
			End If
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsEnglish Then
					winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
				End If
				bRuleApplies = winProps.CF_IsEnglish
			End If
		End If
		
		' All six English alternatives feed this one flag, so message 89800 is created at most
		' once per call.
		If bRuleApplies Then
			' Q19 is the question the error is attached to and the first source question,
			' alongside the color question (Q91) and the standard jamb question (Q28). The width
			' tested above is read from Q57.
			Dim LRC_englishPJM As Limitations = Me.CreateLimitation(GetRuleMessage_89800, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.Q19_Frame_CustomJambOverallWidth, False)
			LRC_englishPJM.SetSourceWindowQuestions(winProps.Q19_Frame_CustomJambOverallWidth, winProps.Q91_BaseColor_ExteriorAluminumBaseColor, winProps.Q28_Frame_JambWidth)
			
			If Not SourceCommon.LimitationErrors.Contains(LRC_englishPJM) Then SourceCommon.LimitationErrors.Add(LRC_englishPJM)
		End If
		
		' bRuleApplies is overwritten, not combined, so the French result does not depend on the
		' English one; a window can receive 89800, 89802, both or neither.
		bRuleApplies = winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
		If bRuleApplies Then
			If winProps.CFNotSet_IsFrench Then
				winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
			End If
			' Same fall-through as the English block, using the IsFrench cache that any earlier
			' rule on this window may already have filled.
			bRuleApplies = winProps.CF_IsFrench
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
				End If
				bRuleApplies = winProps.CF_IsFrench
			End If
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 6.625 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
				End If
				bRuleApplies = winProps.CF_IsFrench
			End If
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
				End If
				bRuleApplies = winProps.CF_IsFrench
			End If
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
				End If
				bRuleApplies = winProps.CF_IsFrench
			End If
		End If
		If Not bRuleApplies Then
			bRuleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth) AndAlso winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
			If bRuleApplies Then
				If winProps.CFNotSet_IsFrench Then
					winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
				End If
				bRuleApplies = winProps.CF_IsFrench
			End If
		End If
		
		' French message 89802 carries the same anchor and source questions as the English one.
		If bRuleApplies Then
			Dim LRC_frenchPJM As Limitations = Me.CreateLimitation(GetRuleMessage_89802, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.Q19_Frame_CustomJambOverallWidth, False)
			LRC_frenchPJM.SetSourceWindowQuestions(winProps.Q19_Frame_CustomJambOverallWidth, winProps.Q91_BaseColor_ExteriorAluminumBaseColor, winProps.Q28_Frame_JambWidth)
			
			If Not SourceCommon.LimitationErrors.Contains(LRC_frenchPJM) Then SourceCommon.LimitationErrors.Add(LRC_frenchPJM)
		End If
	End Sub

	''' <summary>
	''' The InternalOnly = Yes branch of R89801: the alternatives of R89803 (a custom jamb under the
	''' minimum or the standard 4 5/8" jamb, on the Black, White or Commercial Brown exterior aluminum
	''' colors) with the 6 1/4" minimum (6.25) of its messages, 89805 (English) and 89806 (French).
	''' </summary>
	<JitInPKCaching()> _
	Private Sub ApplyRuleBasedLimitations_R89804(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
		' bColor accepts exactly the three color option strings and also requires the color
		' question to be visible; any other color, or a hidden color question, ends the method.
		Dim bColor As Boolean = (winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Black (K-90421)" OrElse winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" OrElse winProps.QV91_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (K-7390)") AndAlso IsVisible(winProps.Q91_BaseColor_ExteriorAluminumBaseColor)
		' Same alternatives as R89803 but with a 6.25 threshold. A visible custom jamb of 6.4 does
		' not trigger the custom-jamb branch here (6.4 is not below 6.25), though it would in
		' R89803 (6.4 < 6.625). A value of 6.0 triggers both methods.
		Dim bRuleApplies As Boolean = bColor AndAlso ((winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 6.25 AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)) OrElse (winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)))
		' Leaves before resolving either language, so CustomCondition is not called when the
		' answers already pass.
		If Not bRuleApplies Then Exit Sub
		' Unlike R89803, the answer checks are evaluated once and shared by both languages; each
		' language is then resolved and cached independently.
		If winProps.CFNotSet_IsEnglish Then
			winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsEnglish = False
		End If
		If winProps.CF_IsEnglish Then
			Dim LRC_englishPJM As Limitations = Me.CreateLimitation(GetRuleMessage_89805, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.Q19_Frame_CustomJambOverallWidth, False)
			LRC_englishPJM.SetSourceWindowQuestions(winProps.Q19_Frame_CustomJambOverallWidth, winProps.Q91_BaseColor_ExteriorAluminumBaseColor, winProps.Q28_Frame_JambWidth)
			If Not SourceCommon.LimitationErrors.Contains(LRC_englishPJM) Then SourceCommon.LimitationErrors.Add(LRC_englishPJM)
		End If
		' Checked whatever the English outcome was, so both messages are added when both language
		' conditions hold.
		If winProps.CFNotSet_IsFrench Then
			winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow)) : winProps.CFNotSet_IsFrench = False
		End If
		If winProps.CF_IsFrench Then
			Dim LRC_frenchPJM As Limitations = Me.CreateLimitation(GetRuleMessage_89806, LimitationLevels.Catastrophic, LimitationTypes.Error, winProps.Q19_Frame_CustomJambOverallWidth, False)
			LRC_frenchPJM.SetSourceWindowQuestions(winProps.Q19_Frame_CustomJambOverallWidth, winProps.Q91_BaseColor_ExteriorAluminumBaseColor, winProps.Q28_Frame_JambWidth)
			If Not SourceCommon.LimitationErrors.Contains(LRC_frenchPJM) Then SourceCommon.LimitationErrors.Add(LRC_frenchPJM)
		End If
	End Sub

#End Region 'Window Level - Rule Based Limitations
	'-----------------------------------------------------------------------------
End Class
