' Applies one batch of question-filtering rules to a window's Color / Finish questions. It reads
' answer strings and product-type values from the window properties object and, through a fixed
' sequence of If blocks, shows or hides whole questions or hides single answer choices. The rules
' run strictly top to bottom and only ever assign visibility. So when two blocks touch the same
' question the later one decides, and a question that no block matches keeps the visibility it had
' on entry. Some rules also depend on a custom condition whose result is cached on the window
' properties object behind a not-set flag. When the script-history flag is on, each change also
' records an entry through AddQAScriptHistory, which does not affect visibility.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Interface
Imports WeltaRia.CommonLibrary
Imports System.Data.SqlClient

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering

#Region "WindowQuestionFiltering Methods"

	''' <summary>
	''' Only SourceWindow and winProps are read. SourceWindow is used only to build the parameter
	''' for the CustomCondition calls, and every answer value and question reference comes from
	''' winProps. Each question reference is checked against Nothing before use, so if a question is
	''' absent on this window its rule does nothing instead of throwing.
	''' </summary>
	<JitInPKCachingAttribute()>
	Private Sub WindowQuestionFiltering_S27(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
		' Either an all-same exterior paint answer or, in the next block, a Wood frame material is
		' enough to hide the exterior frame paint colors. No later block in this method makes that
		' question visible again.
		If winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winProps.Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
			winProps.Q376_ColorFinish_ExteriorFramePaintColors.Visible = False
			' Logging is gated separately from the visibility change. With the history flag off
			' the question is still hidden and only the record is skipped. The same pattern
			' repeats in every block below.
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5816, "Color / Finish", "Exterior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' This hide is independent of the paint-color rule above, so both may run for the same
		' window; the second assignment is harmless because it sets the same value.
		If winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso winProps.Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
			winProps.Q376_ColorFinish_ExteriorFramePaintColors.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5817, "Color / Finish", "Exterior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' Shows the stopper color only when three things hold: the moulding answer is neither the
		' "Unanswered" sentinel nor "No Door Stopper", and the exterior is painted in different
		' colors. The next block can still undo this. Example: "Exterior painted different
		' colors", a real moulding answer and "PVC" frame material; this block sets Visible True,
		' the next sets it False, and the question ends hidden.
		If winProps.QV85_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso winProps.QV85_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso winProps.Q377_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
			winProps.Q377_ColorFinish_ExteriorFrameStopperColor.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(35511, "Color / Finish", "Exterior Frame Stopper Color", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' This hide must stay after the show above. If it ran first, the show would override it
		' for PVC or aluminum-capped frames.
		If (winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") AndAlso winProps.Q377_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
			winProps.Q377_ColorFinish_ExteriorFrameStopperColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(50542, "Color / Finish", "Exterior Frame Stopper Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' This hide of the stopper match description is not final, because the stopper-color rules
		' further down set the same question visible again. Trace: paint answer "Yes (Exterior and
		' Interior Same)" with stopper answer "Color match" hides it here and shows it two blocks
		' later, so it ends visible. With a stopper answer that none of the later show rules
		' accept, it stays hidden.
		If winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription IsNot Nothing Then
			winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(9137, "Color / Finish", "Exterior Frame Stopper Color Match Description", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' A plain "Color match" answer shows the frame color match description without consulting
		' any custom condition. The other two answers that show it further down also require the
		' cached condition to be True.
		If winProps.QV376_ColorFinish_ExteriorFramePaintColorsAnswer = "Color match" AndAlso winProps.Q379_ColorFinish_ExteriorFrameColorMatchDescription IsNot Nothing Then
			winProps.Q379_ColorFinish_ExteriorFrameColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7726, "Color / Finish", "Exterior Frame Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Runs after the hide at the paint-answer check, so a "Color match" stopper answer wins
		' over that hide.
		If winProps.QV380_ColorFinish_ExteriorFrameStopperColorAnswer = "Color match" AndAlso winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription IsNot Nothing Then
			winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7727, "Color / Finish", "Exterior Frame Stopper Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Lazy evaluation of the frame paint color condition. While the CFNotSet flag is True, the
		' cached CF value is treated as not computed. CustomCondition is evaluated with a
		' parameter wrapping SourceWindow, and the flag is cleared. The "Reproduction of Color
		' Match" branch below then reuses the stored result instead of calling again. Windows with
		' other answers never trigger the call.
		If winProps.QV376_ColorFinish_ExteriorFramePaintColorsAnswer = "Other Gentek Color" Then
			If winProps.CFNotSet_QuestionVisibleAndValueExterior_Frame_Paint_Colors Then
				winProps.CF_QuestionVisibleAndValueExterior_Frame_Paint_Colors = CustomCondition("QuestionVisibleAndValueExterior_Frame_Paint_Colors", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleAndValueExterior_Frame_Paint_Colors = False
			End If
		End If
		' Reads the cached CF value, so this block must stay after the evaluation block above;
		' otherwise it could test a value not yet computed for this window.
		If winProps.QV376_ColorFinish_ExteriorFramePaintColorsAnswer = "Other Gentek Color" AndAlso winProps.CF_QuestionVisibleAndValueExterior_Frame_Paint_Colors AndAlso winProps.Q379_ColorFinish_ExteriorFrameColorMatchDescription IsNot Nothing Then
			winProps.Q379_ColorFinish_ExteriorFrameColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7861, "Color / Finish", "Exterior Frame Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Same lazy evaluation as above, sharing the flag. Only one answer string can match, so at
		' most one of the two evaluation blocks runs. If the flag was already cleared on an
		' earlier pass, neither block calls CustomCondition.
		If winProps.QV376_ColorFinish_ExteriorFramePaintColorsAnswer = "Reproduction of Color Match" Then
			If winProps.CFNotSet_QuestionVisibleAndValueExterior_Frame_Paint_Colors Then
				winProps.CF_QuestionVisibleAndValueExterior_Frame_Paint_Colors = CustomCondition("QuestionVisibleAndValueExterior_Frame_Paint_Colors", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleAndValueExterior_Frame_Paint_Colors = False
			End If
		End If
		' A False cached condition leaves the description as it was on entry; nothing here hides
		' it.
		If winProps.QV376_ColorFinish_ExteriorFramePaintColorsAnswer = "Reproduction of Color Match" AndAlso winProps.CF_QuestionVisibleAndValueExterior_Frame_Paint_Colors AndAlso winProps.Q379_ColorFinish_ExteriorFrameColorMatchDescription IsNot Nothing Then
			winProps.Q379_ColorFinish_ExteriorFrameColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7862, "Color / Finish", "Exterior Frame Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' The stopper color uses its own cached condition and not-set flag, separate from the
		' frame paint color pair, so evaluating one never fills in the other.
		If winProps.QV380_ColorFinish_ExteriorFrameStopperColorAnswer = "Other Gentek Color" Then
			If winProps.CFNotSet_QuestionVisibleExterior_Frame_Stopper_Color Then
				winProps.CF_QuestionVisibleExterior_Frame_Stopper_Color = CustomCondition("QuestionVisibleExterior_Frame_Stopper_Color", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Frame_Stopper_Color = False
			End If
		End If
		' Depends on the stopper condition evaluated just above, so the evaluation block must
		' precede it.
		If winProps.QV380_ColorFinish_ExteriorFrameStopperColorAnswer = "Other Gentek Color" AndAlso winProps.CF_QuestionVisibleExterior_Frame_Stopper_Color AndAlso winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription IsNot Nothing Then
			winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7863, "Color / Finish", "Exterior Frame Stopper Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Second evaluation point for the stopper flag; whichever of the two stopper answers is
		' present triggers the single evaluation.
		If winProps.QV380_ColorFinish_ExteriorFrameStopperColorAnswer = "Reproduction of Color Match" Then
			If winProps.CFNotSet_QuestionVisibleExterior_Frame_Stopper_Color Then
				winProps.CF_QuestionVisibleExterior_Frame_Stopper_Color = CustomCondition("QuestionVisibleExterior_Frame_Stopper_Color", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Frame_Stopper_Color = False
			End If
		End If
		' Like the block at the "Other" stopper answer, this can re-show a description hidden
		' earlier by the "Yes (Exterior and Interior Same)" paint rule.
		If winProps.QV380_ColorFinish_ExteriorFrameStopperColorAnswer = "Reproduction of Color Match" AndAlso winProps.CF_QuestionVisibleExterior_Frame_Stopper_Color AndAlso winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription IsNot Nothing Then
			winProps.Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7864, "Color / Finish", "Exterior Frame Stopper Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Any answer other than exactly "Yes", including the "Unanswered" sentinel, hides the five
		' listed choices of the brickmould paint colors question. SetVisible on Answers hides
		' single choices and leaves the question's own visibility unchanged.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			If winProps.Q251_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
				' The Nothing check is repeated for each choice, so each choice hide and its
				' history record, tagged with the choice text, stands on its own.
				winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(False, "ST-04D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84543, "Color / Finish", "Brickmould Paint Colors", "ST-04D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q251_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
				winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(False, "ST-03D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84544, "Color / Finish", "Brickmould Paint Colors", "ST-03D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q251_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
				winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(False, "ST-05D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84545, "Color / Finish", "Brickmould Paint Colors", "ST-05D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q251_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
				winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(False, "ST-02D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84546, "Color / Finish", "Brickmould Paint Colors", "ST-02D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q251_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
				winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(False, "ST-01D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84547, "Color / Finish", "Brickmould Paint Colors", "ST-01D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
		End If
		' The parentheses group all the OR-ed triggers, so the Nothing check applies to each of
		' them. The color-sample product type triggers the hide only when iPConf equals
		' ProductConfigurations.NULL. Replacement sash, full frame and storm door trigger it
		' whatever the configuration.
		If (winProps.QV325_ColorFinish_PaintAnswer = "No" OrElse (winProps.iBasePType = ProductTypes.ColorSample AndAlso winProps.iPConf = ProductConfigurations.NULL) OrElse winProps.iBasePType = ProductTypes.ReplacementSash OrElse winProps.iBasePType = ProductTypes.FullFrame OrElse winProps.iBasePType = ProductTypes.StormDoor) AndAlso winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
			winProps.Q247_ColorFinish_ExteriorPostColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8409, "Color / Finish", "Exterior Post Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' Together with the block above and the next one, this hides the exterior post color for
		' an unanswered or all-same exterior paint answer. No block in this method shows it again;
		' only its choices are pruned later.
		If winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Unanswered" AndAlso winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
			winProps.Q247_ColorFinish_ExteriorPostColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8410, "Color / Finish", "Exterior Post Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
			winProps.Q247_ColorFinish_ExteriorPostColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8412, "Color / Finish", "Exterior Post Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' The post color match description relies on the cached condition stored under the glass
		' moulding paint color name, and shares that flag across the three post color answers
		' below. Unlike the frame and slab rules, even "Color match" requires this condition here.
		If winProps.QV381_ColorFinish_ExteriorPostColorAnswer = "Color match" Then
			If winProps.CFNotSet_QuestionVisibleExterior_Glass_Moulding_Paint_Color Then
				winProps.CF_QuestionVisibleExterior_Glass_Moulding_Paint_Color = CustomCondition("QuestionVisibleExterior_Glass_Moulding_Paint_Color", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Glass_Moulding_Paint_Color = False
			End If
		End If
		' If the cached condition is False, the description keeps its entry visibility; no block
		' in this method hides it.
		If winProps.QV381_ColorFinish_ExteriorPostColorAnswer = "Color match" AndAlso winProps.CF_QuestionVisibleExterior_Glass_Moulding_Paint_Color AndAlso winProps.Q382_ColorFinish_ExteriorPostColorMatchDescription IsNot Nothing Then
			winProps.Q382_ColorFinish_ExteriorPostColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8417, "Color / Finish", "Exterior Post Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Reuses the same flag, so if the "Color match" branch already evaluated it the stored
		' result is used.
		If winProps.QV381_ColorFinish_ExteriorPostColorAnswer = "Other Gentek Color" Then
			If winProps.CFNotSet_QuestionVisibleExterior_Glass_Moulding_Paint_Color Then
				winProps.CF_QuestionVisibleExterior_Glass_Moulding_Paint_Color = CustomCondition("QuestionVisibleExterior_Glass_Moulding_Paint_Color", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Glass_Moulding_Paint_Color = False
			End If
		End If
		If winProps.QV381_ColorFinish_ExteriorPostColorAnswer = "Other Gentek Color" AndAlso winProps.CF_QuestionVisibleExterior_Glass_Moulding_Paint_Color AndAlso winProps.Q382_ColorFinish_ExteriorPostColorMatchDescription IsNot Nothing Then
			winProps.Q382_ColorFinish_ExteriorPostColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8418, "Color / Finish", "Exterior Post Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Third evaluation point for the same flag; only one of the three post color answers can
		' be present, so the condition is computed at most once.
		If winProps.QV381_ColorFinish_ExteriorPostColorAnswer = "Reproduction of Color Match" Then
			If winProps.CFNotSet_QuestionVisibleExterior_Glass_Moulding_Paint_Color Then
				winProps.CF_QuestionVisibleExterior_Glass_Moulding_Paint_Color = CustomCondition("QuestionVisibleExterior_Glass_Moulding_Paint_Color", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Glass_Moulding_Paint_Color = False
			End If
		End If
		If winProps.QV381_ColorFinish_ExteriorPostColorAnswer = "Reproduction of Color Match" AndAlso winProps.CF_QuestionVisibleExterior_Glass_Moulding_Paint_Color AndAlso winProps.Q382_ColorFinish_ExteriorPostColorMatchDescription IsNot Nothing Then
			winProps.Q382_ColorFinish_ExteriorPostColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8419, "Color / Finish", "Exterior Post Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Same five-choice hide as for the brickmould colors, applied to the exterior post color.
		' It runs whether or not earlier blocks hid the whole question, because choice visibility
		' is set independently of question visibility.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			If winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
				winProps.Q247_ColorFinish_ExteriorPostColor.Answers.SetVisible(False, "ST-04D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84533, "Color / Finish", "Exterior Post Color", "ST-04D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
				winProps.Q247_ColorFinish_ExteriorPostColor.Answers.SetVisible(False, "ST-03D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84534, "Color / Finish", "Exterior Post Color", "ST-03D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
				winProps.Q247_ColorFinish_ExteriorPostColor.Answers.SetVisible(False, "ST-05D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84535, "Color / Finish", "Exterior Post Color", "ST-05D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
				winProps.Q247_ColorFinish_ExteriorPostColor.Answers.SetVisible(False, "ST-02D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84536, "Color / Finish", "Exterior Post Color", "ST-02D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
				winProps.Q247_ColorFinish_ExteriorPostColor.Answers.SetVisible(False, "ST-01D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84537, "Color / Finish", "Exterior Post Color", "ST-01D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
		End If
		' The interior post color is hidden by a "No" paint answer, an unanswered interior paint
		' color, or an all-same interior color. These mirror the exterior post rules but have no
		' product-type triggers.
		If winProps.QV325_ColorFinish_PaintAnswer = "No" AndAlso winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
			winProps.Q249_ColorFinish_InteriorPostColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8420, "Color / Finish", "Interior Post Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Unanswered" AndAlso winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
			winProps.Q249_ColorFinish_InteriorPostColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8421, "Color / Finish", "Interior Post Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
			winProps.Q249_ColorFinish_InteriorPostColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8423, "Color / Finish", "Interior Post Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' These three shows of the interior post match description depend only on the interior
		' post color answer. They need no custom condition and do not check whether the interior
		' post color question itself is visible.
		If winProps.QV383_ColorFinish_InteriorPostColorAnswer = "Color match" AndAlso winProps.Q384_ColorFinish_InteriorPostColorMatchDescription IsNot Nothing Then
			winProps.Q384_ColorFinish_InteriorPostColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8426, "Color / Finish", "Interior Post Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		If winProps.QV383_ColorFinish_InteriorPostColorAnswer = "Other Gentek Color" AndAlso winProps.Q384_ColorFinish_InteriorPostColorMatchDescription IsNot Nothing Then
			winProps.Q384_ColorFinish_InteriorPostColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8427, "Color / Finish", "Interior Post Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		If winProps.QV383_ColorFinish_InteriorPostColorAnswer = "Reproduction of Color Match" AndAlso winProps.Q384_ColorFinish_InteriorPostColorMatchDescription IsNot Nothing Then
			winProps.Q384_ColorFinish_InteriorPostColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8428, "Color / Finish", "Interior Post Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Hides the interior post color unless at least one of the interior frame material or
		' interior post material answers is "PVC Capped Inside". Example: frame "PVC Capped
		' Inside" with any post material skips the hide. Two other values, including both
		' "Unanswered", hide it.
		If winProps.QV97_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside" AndAlso winProps.QV385_Frame_InteriorPostMaterialAnswer <> "PVC Capped Inside" Then
			If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
				winProps.Q249_ColorFinish_InteriorPostColor.Visible = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(35516, "Color / Finish", "Interior Post Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
		End If
		' Same five-choice hide applied to the interior post color, independent of whether the
		' whole question was hidden above.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
				winProps.Q249_ColorFinish_InteriorPostColor.Answers.SetVisible(False, "ST-04D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84538, "Color / Finish", "Interior Post Color", "ST-04D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
				winProps.Q249_ColorFinish_InteriorPostColor.Answers.SetVisible(False, "ST-03D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84539, "Color / Finish", "Interior Post Color", "ST-03D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
				winProps.Q249_ColorFinish_InteriorPostColor.Answers.SetVisible(False, "ST-05D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84540, "Color / Finish", "Interior Post Color", "ST-05D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
				winProps.Q249_ColorFinish_InteriorPostColor.Answers.SetVisible(False, "ST-02D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84541, "Color / Finish", "Interior Post Color", "ST-02D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
			If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
				winProps.Q249_ColorFinish_InteriorPostColor.Answers.SetVisible(False, "ST-01D")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(84542, "Color / Finish", "Interior Post Color", "ST-01D", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
				End If
			End If
		End If
		' Choice-level rules for the exterior slab standard color. A "White #141" color answer
		' hides the "Primed" choice. For steel slabs only, a "Primed" color answer hides the
		' "White #141" choice, so a non-steel slab with "Primed" keeps both choices.
		If winProps.QV164_ColorFinish_ColorAnswer = "White #141" AndAlso winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
			winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Answers.SetVisible(False, "Primed")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7970, "Color / Finish", "Exterior Slab Standard Color", "Primed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV22_UnitType_SlabMaterialAnswer = "Steel" AndAlso winProps.QV164_ColorFinish_ColorAnswer = "Primed" AndAlso winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
			winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Answers.SetVisible(False, "White #141")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7971, "Color / Finish", "Exterior Slab Standard Color", "White #141", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' After the choices are pruned, these four blocks may hide the whole question. Any one
		' trigger is enough: a "No" or "Yes (Exterior and Interior Same)" paint answer, an
		' unanswered exterior paint color, or an all-same exterior color. No block re-shows it.
		If winProps.QV325_ColorFinish_PaintAnswer = "No" AndAlso winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
			winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5825, "Color / Finish", "Exterior Slab Standard Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
			winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(8968, "Color / Finish", "Exterior Slab Standard Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Unanswered" AndAlso winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
			winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5826, "Color / Finish", "Exterior Slab Standard Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
			winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5828, "Color / Finish", "Exterior Slab Standard Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' For the slab color match description, the "Other" and "Reproduction of Color Match"
		' answers need the cached slab condition. "Color match" at the block after next shows it
		' without the condition.
		If winProps.QV387_ColorFinish_ExteriorSlabStandardColorAnswer = "Other Gentek Color" Then
			If winProps.CFNotSet_QuestionVisibleExterior_Slab_Standard_Color Then
				winProps.CF_QuestionVisibleExterior_Slab_Standard_Color = CustomCondition("QuestionVisibleExterior_Slab_Standard_Color", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Slab_Standard_Color = False
			End If
		End If
		' Uses the slab condition evaluated just above, so the two blocks must stay in this order.
		If winProps.QV387_ColorFinish_ExteriorSlabStandardColorAnswer = "Other Gentek Color" AndAlso winProps.CF_QuestionVisibleExterior_Slab_Standard_Color AndAlso winProps.Q388_ColorFinish_ExteriorSlabColorMatchDescription IsNot Nothing Then
			winProps.Q388_ColorFinish_ExteriorSlabColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7865, "Color / Finish", "Exterior Slab Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		If winProps.QV387_ColorFinish_ExteriorSlabStandardColorAnswer = "Color match" AndAlso winProps.Q388_ColorFinish_ExteriorSlabColorMatchDescription IsNot Nothing Then
			winProps.Q388_ColorFinish_ExteriorSlabColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7728, "Color / Finish", "Exterior Slab Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' Shares the slab flag with the "Other" branch; only one answer can match, so at most one
		' evaluation occurs.
		If winProps.QV387_ColorFinish_ExteriorSlabStandardColorAnswer = "Reproduction of Color Match" Then
			If winProps.CFNotSet_QuestionVisibleExterior_Slab_Standard_Color Then
				winProps.CF_QuestionVisibleExterior_Slab_Standard_Color = CustomCondition("QuestionVisibleExterior_Slab_Standard_Color", New CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Slab_Standard_Color = False
			End If
		End If
		If winProps.QV387_ColorFinish_ExteriorSlabStandardColorAnswer = "Reproduction of Color Match" AndAlso winProps.CF_QuestionVisibleExterior_Slab_Standard_Color AndAlso winProps.Q388_ColorFinish_ExteriorSlabColorMatchDescription IsNot Nothing Then
			winProps.Q388_ColorFinish_ExteriorSlabColorMatchDescription.Visible = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(7866, "Color / Finish", "Exterior Slab Color Match Description", "", SharedLibrary.QAHistoryActions.Need_to_Review, "", winProps.oWindow)
			End If
		End If
		' The interior slab color is hidden by the same three triggers used for the interior post
		' color, without the material check. Nothing in this method shows it again.
		If winProps.QV325_ColorFinish_PaintAnswer = "No" AndAlso winProps.Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
			winProps.Q389_ColorFinish_InteriorSlabColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5852, "Color / Finish", "Interior Slab Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		If winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Unanswered" AndAlso winProps.Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
			winProps.Q389_ColorFinish_InteriorSlabColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5853, "Color / Finish", "Interior Slab Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
		' Last rule of the method; the interior slab color's final visibility is decided by these
		' three hides and its entry state.
		If winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso winProps.Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
			winProps.Q389_ColorFinish_InteriorSlabColor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
				SharedLibrary.AddQAScriptHistory(5855, "Color / Finish", "Interior Slab Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
			End If
		End If
	End Sub

#End Region

End Class
