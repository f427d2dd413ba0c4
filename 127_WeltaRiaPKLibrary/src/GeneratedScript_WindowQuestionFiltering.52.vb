' Hides individual answer choices on a window's frame questions, and in one case a whole question,
' based on answers already given and on cached custom conditions. Each rule method takes the same
' four arguments and reads and writes question state through winProps. Each method tests a
' question object for Nothing before touching it, so a question absent from the window is skipped.
' After each hide, when ParadigmPlusAppConfig.CanViewQAScriptHistory is true,
' SharedLibrary.AddQAScriptHistory records the section, question, answer text and the Hide action
' against winProps.oWindow. WindowQuestionFiltering_R65825 also calls further rule methods of the
' class and fills the CF_ cached condition fields it shares with them.
Imports WeltaRia
Imports ZALDETIA.PKLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering
	
	''' <summary>
	''' Unconditionally hides the listed choices on the jamb width, other jamb extension width and
	''' base jamb depth questions. The question reference is checked again before every choice
	''' rather than once per question; nothing in between reassigns it, so the result is the same.
	''' In the VB literals a doubled quote stands for one inch mark, so the text sent for the first
	''' choice is 7 1/2 followed by a single quotation mark.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub WindowQuestionFiltering_R70943(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
		' The "If true" test makes this block always run, so these hides apply to every window
		' passed in.
		If true Then 
			if object.ReferenceEquals(winProps.Q76_Frame_JambWidth, Nothing) = False then
				winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/2""")
				' Logging is independent of the hide. The hide above happens whether or not the
				' flag is on, and the history entry is written only when it is on. The first
				' argument is the numeric identifier stored with this entry; each hide passes its
				' own, which differs from the number in the method name.
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70942,"Frame", "Jamb Width","7 1/2""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/4"" (Extended to Interior)")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70952,"Frame", "Other Jamb Extension Width","8 1/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/2"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70951,"Frame", "Other Jamb Extension Width","8 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 3/4"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80125,"Frame", "Other Jamb Extension Width","8 3/4"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10"" (Extended to Interior)")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70950,"Frame", "Other Jamb Extension Width","10"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/4"" (Extended to Interior)")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70949,"Frame", "Other Jamb Extension Width","10 1/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/2"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80124,"Frame", "Other Jamb Extension Width","10 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/2"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70953,"Frame", "Other Jamb Extension Width","9 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/4"" (Extended to Interior)")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70954,"Frame", "Other Jamb Extension Width","9 1/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 3/4"" (Extended to Interior)")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(88420,"Frame", "Other Jamb Extension Width","9 3/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q79_Frame_BaseJambDepth, Nothing) = False then
				winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "7 1/2""")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70947,"Frame", "Base Jamb Depth","7 1/2""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
	End Sub

	''' <summary>
	''' Hides extension width choices that do not fit the current base jamb depth answer. Two
	''' independent tests each hide three choices unless the answer equals the depth that block
	''' keeps. With an answer of 7 3/4 inches, the first block is skipped and the second hides 8
	''' 1/2, 9 1/2 and 10. With 7 1/2 inches, only the first block runs and hides 9 3/4, 8 3/4 and
	''' 10 1/2. Any other text, including an unanswered value, runs both blocks and hides all six.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub WindowQuestionFiltering_R80127(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
		' The comparison is on the whole string, inch mark included, so a depth written any other
		' way counts as a mismatch and triggers the hides.
		If Not (winProps.QV79_Frame_BaseJambDepthAnswer = "7 3/4""") Then
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 3/4"" (Extended to Interior)")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80126,"Frame", "Other Jamb Extension Width","9 3/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 3/4"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80129,"Frame", "Other Jamb Extension Width","8 3/4"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/2"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80128,"Frame", "Other Jamb Extension Width","10 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
		' This is not an Else of the block above; both tests are evaluated, which is why an answer
		' matching neither depth hides all six choices.
		If Not (winProps.QV79_Frame_BaseJambDepthAnswer = "7 1/2""") Then
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/2"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80130,"Frame", "Other Jamb Extension Width","8 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/2"" Extended to Interior")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80131,"Frame", "Other Jamb Extension Width","9 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q75_Frame_OtherJambExtensionWidth, Nothing) = False then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10"" (Extended to Interior)")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80132,"Frame", "Other Jamb Extension Width","10"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
	End Sub

	''' <summary>
	''' Hides base jamb depth and jamb width choices based on the internal-only options answer
	''' combined with the frame vintage answer. The first and third blocks share one test and
	''' together hide the 7 3/4 inch choice on both questions. The middle block hides the 7 1/2 inch
	''' choice on both questions.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub WindowQuestionFiltering_R80096(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
		' Both answers must match exactly. If the internal-only answer is anything other than Yes,
		' this block does nothing, whatever the vintage.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV313_Frame_LumaFrameVintageAnswer = "Pre August 2017" Then 
			if object.ReferenceEquals(winProps.Q79_Frame_BaseJambDepth, Nothing) = False then
				winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "7 3/4""")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80095,"Frame", "Base Jamb Depth","7 3/4""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
		' AndAlso binds tighter than OrElse, so this reads as (Yes AndAlso Insulbar Frame) OrElse
		' No. An internal-only answer of No hides the 7 1/2 inch choices regardless of vintage.
		' Yes with the vintage value tested in the first block hides nothing here, and so does an
		' answer that is neither Yes nor No.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV313_Frame_LumaFrameVintageAnswer = "Insulbar Frame" OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then 
			if object.ReferenceEquals(winProps.Q79_Frame_BaseJambDepth, Nothing) = False then
				winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "7 1/2""")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80098,"Frame", "Base Jamb Depth","7 1/2""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q76_Frame_JambWidth, Nothing) = False then
				winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/2""")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80097,"Frame", "Jamb Width","7 1/2""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV313_Frame_LumaFrameVintageAnswer = "Pre August 2017" Then 
			if object.ReferenceEquals(winProps.Q76_Frame_JambWidth, Nothing) = False then
				winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 3/4""")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80099,"Frame", "Jamb Width","7 3/4""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
	End Sub

	''' <summary>
	''' Hides two brickmould choices for every window, then runs follow-on rules chosen by series,
	''' door, custom condition and material answers, and finally may hide the brickmould
	''' installation question. Custom conditions are computed through CustomCondition only when
	''' first needed and then cached in winProps. A CFNotSet_ flag of True means the matching CF_
	''' field holds no result yet. Clearing the flag after storing the result stops any later check
	''' that reads the flag from recomputing it.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub WindowQuestionFiltering_R65825(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
		' This block always runs, so these two choices are hidden before any chained rule is
		' called.
		If true Then 
			if object.ReferenceEquals(winProps.Q94_Frame_BrickmouldorNailFin, Nothing) = False then
				winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65818,"Frame", "Brickmould or Nail Fin","PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
			if object.ReferenceEquals(winProps.Q94_Frame_BrickmouldorNailFin, Nothing) = False then
				winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, Ext Sill 1 1/4""")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65821,"Frame", "Brickmould or Nail Fin","Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
		' Series 18 with the half-door answer runs WindowQuestionFiltering_R87368 with the same
		' arguments, so anything it changes on winProps is seen by the steps that follow.
		If winProps.iSeriesID = 18 AndAlso winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then 
			WindowQuestionFiltering_R87368(SourceWindow, wrapProps, winProps, wsProps)
		End If
		' Lazy fetch: the transom condition is evaluated once from SourceWindow and stored, then
		' the flag is cleared so it is not evaluated again.
		If winProps.CFNotSet_ConfigHasTransom Then
			winProps.CF_ConfigHasTransom = CustomCondition("ConfigHasTransom", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
			winProps.CFNotSet_ConfigHasTransom = False
		End If
		' Without a transom, the common-association condition is fetched in the same lazy way and,
		' if true, WindowQuestionFiltering_R65809 runs.
		If Not (winProps.CF_ConfigHasTransom) Then
			If winProps.CFNotSet_IsAssociatedWithCommon Then
				winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_IsAssociatedWithCommon = False
			End If
			If winProps.CF_IsAssociatedWithCommon Then 
				WindowQuestionFiltering_R65809(SourceWindow, wrapProps, winProps, wsProps)
			End If
		End If
		' The flag was cleared above, so unless a rule called in between set it back to True, this
		' block is skipped and the cached transom value is reused.
		If winProps.CFNotSet_ConfigHasTransom Then
			winProps.CF_ConfigHasTransom = CustomCondition("ConfigHasTransom", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
			winProps.CFNotSet_ConfigHasTransom = False
		End If
		' This mirrors the no-transom branch above. Because both branches read the same cached
		' transom value, only one of WindowQuestionFiltering_R65809 and
		' WindowQuestionFiltering_R65811 runs, unless a called rule changes that value.
		' IsAssociatedWithCommon is fetched only when one of these branches is reached.
		If winProps.CF_ConfigHasTransom Then
			If winProps.CFNotSet_IsAssociatedWithCommon Then
				winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_IsAssociatedWithCommon = False
			End If
			If winProps.CF_IsAssociatedWithCommon Then 
				WindowQuestionFiltering_R65811(SourceWindow, wrapProps, winProps, wsProps)
			End If
		End If
		' Series 1 with an aluminum-capped exterior runs WindowQuestionFiltering_R70821. The Nail
		' Fin Only hide that follows applies to series 1 whatever the material.
		If winProps.iSeriesID = 1 AndAlso winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" Then 
			WindowQuestionFiltering_R70821(SourceWindow, wrapProps, winProps, wsProps)
		End If
		If winProps.iSeriesID = 1 Then 
			if object.ReferenceEquals(winProps.Q94_Frame_BrickmouldorNailFin, Nothing) = False then
				winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71682,"Frame", "Brickmould or Nail Fin","Nail Fin Only", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
		' Any of the three answers, including the literal Unanswered text, hides the whole
		' installation question; any other brickmould answer leaves it as it is.
		If winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None" Then 
			if object.ReferenceEquals(winProps.Q99_Frame_BrickmouldInstallation, Nothing) = False then
				' Visible is set on the question itself rather than on one answer, so the whole
				' question is hidden; this is why the history entry passes an empty answer text.
				winProps.Q99_Frame_BrickmouldInstallation.Visible=False
				If me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65844,"Frame", "Brickmould Installation","", SharedLibrary.QAHistoryActions.Hide,"",winProps.oWindow)
			end if
		End If
	End Sub

End Class
