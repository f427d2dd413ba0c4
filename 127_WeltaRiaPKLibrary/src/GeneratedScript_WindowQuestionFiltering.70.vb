' Sets which Color / Finish questions of one window are visible, locked or limited to certain
' answers, based on earlier answers held on winProps and on the window's product type.
' WindowQuestionFiltering_S26 runs a fixed sequence of independent rule blocks. Each block tests
' answer strings and, when it matches, hides, shows or unlocks a question, or shows or hides
' single answer codes within one. A few rules also consult named custom conditions, which are
' computed once and cached on winProps through paired CF_ and CFNotSet_ fields, so later blocks
' reuse the result. When the CanViewQAScriptHistory config flag is set, each change is also
' written to the QA script history.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports ZALDETIA.Interface.ParadigmPlus
Imports ZALDETIA.DataLayer.ParadigmPlus
Imports ZALDETIA.BusinessLayer.ParadigmPlus
Imports WeltaRia.CoreObjectLib.ParadigmPlus
Imports ZALDETIA.LogicLayer.ParadigmPlus
Imports ZALDETIA.ProgramLib
Imports ZALDETIA.CodeKitLibrary
Imports ZALDETIA.CommonUI
Imports ZALDETIA.PriceKitLibrary
Imports WeltaRia.CustomScriptedQuestions
Imports ZALDETIA.Services
Imports System.Text.RegularExpressions
Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering
	
	#Region  "WindowQuestionFiltering_Q_137"
	
	''' <summary>
	''' A block assigns only when its test matches. A question that no matching block touches keeps
	''' the Visible, Locked and answer visibility it had on entry, so this method adds to that state
	''' rather than rebuilding it. Blocks run top to bottom and simply assign, so where two matching
	''' blocks set the same question, the later one wins. SourceWindow reaches only the parameter
	''' objects passed to CustomCondition.
	''' </summary>
	<JitInPKCachingAttribute> _
	Private Sub WindowQuestionFiltering_S26(ByVal SourceWindow as WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps as GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps as GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

'		Answer "Interior"
		If( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Interior")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Interior")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Interior")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Interior")) Then
			' The test above reduces to two parts: the base type is patio door, patio door set,
			' single swing door or double swing door, and the paint answer is "Yes (Exterior and
			' Interior Same)", "Unanswered" or "Interior". For example, a single swing door
			' answered "Interior" hides Exterior Color, while one answered "No" matches nothing
			' here and is left as it was. The Nothing check skips the rule when winProps holds no
			' such question, so the assignment cannot throw.
			If( Not winProps.Q329_ColorFinish_ExteriorColor Is Nothing) Then
				' Hiding does not touch Locked, so whatever lock state the question had stays in
				' place.
				winProps.Q329_ColorFinish_ExteriorColor.Visible = false
					' The property is set before this check, so the config flag decides only
					' whether the change is recorded, never whether it happens.
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								' An empty answer code marks the entry as concerning the whole
								' question rather than one answer, and Hidden mirrors the Visible
								' = false just set.
								SharedLibrary.AddQAScriptHistory( 13610, "Color / Finish", "Exterior Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Exterior"
		If( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)")) OrElse( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) Then
			' Same four base door types as the rule above, but for paint answers "Yes (Exterior
			' and Interior Different)" or "Exterior". These values never overlap those of the
			' hiding rule, so at most one of the two fires for a window. Example: a patio door set
			' answered "Exterior" gets Exterior Color shown and unlocked.
			If( Not winProps.Q329_ColorFinish_ExteriorColor Is Nothing) Then
				winProps.Q329_ColorFinish_ExteriorColor.Visible = true
				' Showing also unlocks, so a question locked elsewhere becomes editable. The
				' hiding rules leave Locked alone.
				winProps.Q329_ColorFinish_ExteriorColor.Locked = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 12706, "Color / Finish", "Exterior Color", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Exterior painted different colors"
		If CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso Not(CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite")) AndAlso Not(CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set")) AndAlso Not(CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite")) AndAlso  CBool(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso  CBool(winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") Then
			' Four tests must all hold. The sidelite option must be answered and must not be
			' "Steel Sidelite", "PVC Direct Set" or "Full Lite". The internal-only options answer
			' must be "Yes". The exterior paint colour must be "Exterior painted different
			' colors". Example: a sidelite answer of "Unanswered" fails the first test, so
			' Exterior Kick Panel Color keeps its prior state.
			If( Not winProps.Q366_ColorFinish_ExteriorKickPanelColor Is Nothing) Then
				winProps.Q366_ColorFinish_ExteriorKickPanelColor.Visible = true
				winProps.Q366_ColorFinish_ExteriorKickPanelColor.Locked = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								' Logs a Shown entry for the whole question after it has been
								' shown and unlocked.
								SharedLibrary.AddQAScriptHistory( 61405, "Color / Finish", "Exterior Kick Panel Color", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Yes"
		If CBool(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then
			' With the internal-only options answer "Yes", three answer codes of Exterior Color
			' are made selectable. No block here hides them for other answers, so in that case
			' they keep whatever visibility they already had.
			If( Not winProps.Q329_ColorFinish_ExteriorColor Is Nothing) Then
					' SetVisible acts on the single answer named by its code and leaves the
					' question's own Visible unchanged. These codes can therefore be enabled on a
					' question that the first rule hid.
					winProps.Q329_ColorFinish_ExteriorColor.Answers.SetVisible(  true , "ST-06D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									' Answer-level entries pass the code as the fourth argument,
									' so the history shows which answer changed rather than the
									' whole question.
									SharedLibrary.AddQAScriptHistory( 76960, "Color / Finish", "Exterior Color", "ST-06D", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
						End If
			End If 
			' Each code has its own Nothing check and log entry, so adding or removing a code
			' means copying or deleting one whole block.
			If( Not winProps.Q329_ColorFinish_ExteriorColor Is Nothing) Then
					winProps.Q329_ColorFinish_ExteriorColor.Answers.SetVisible(  true , "ST-07D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 76961, "Color / Finish", "Exterior Color", "ST-07D", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
						End If
			End If 
			If( Not winProps.Q329_ColorFinish_ExteriorColor Is Nothing) Then
					winProps.Q329_ColorFinish_ExteriorColor.Answers.SetVisible(  true , "ST-08D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 76962, "Color / Finish", "Exterior Color", "ST-08D", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
						End If
			End If 
		End If 
'		Answer "Box to Box - Modular"
		If CBool(winProps.iPType <> ProductTypes.siteScreens) AndAlso  CBool(winProps.iPType <> ProductTypes.bayWindow) AndAlso  CBool(winProps.iPType <> ProductTypes.patioDoor) AndAlso  CBool(winProps.iPType <> ProductTypes.gableSet) AndAlso  CBool(winProps.iPType <> ProductTypes.entranceDoor) AndAlso  CBool(winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then
			' Applies only to products whose iPType is not site screens, bay window, patio door,
			' gable set or entrance door, and whose mulling method is "Box to Box - Modular". Note
			' that this rule uses iPType, while the door rules above use iBasePType. Example: a
			' patio door with the modular method fails the type test, so Exterior Post Color stays
			' as it was.
			If( Not winProps.Q247_ColorFinish_ExteriorPostColor Is Nothing) Then
				winProps.Q247_ColorFinish_ExteriorPostColor.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 56408, "Color / Finish", "Exterior Post Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Color match"
		If CBool(winProps.QV329_ColorFinish_ExteriorColorAnswer = "Color match") Then
'        Code Condition CF_QuestionVisibleAndValueExterior_Color
			If( winProps.CFNotSet_QuestionVisibleAndValueExterior_Color ) Then
				' CustomCondition is called only while CFNotSet_ is true. Its Boolean result is
				' then stored in CF_, and later reads reuse the stored value instead of evaluating
				' again.
				winProps.CF_QuestionVisibleAndValueExterior_Color = CustomCondition("QuestionVisibleAndValueExterior_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
				' The flag is cleared only after the result has been stored. If CustomCondition
				' throws, the flag stays true and the condition is evaluated again on the next
				' attempt rather than treated as known.
				winProps.CFNotSet_QuestionVisibleAndValueExterior_Color = false
			End If
			' The description appears only when the colour answer is "Color match" and the cached
			' condition is true. A false result suppresses it even though the answer matched.
			If( winProps.CF_QuestionVisibleAndValueExterior_Color ) Then
				If( Not winProps.Q367_ColorFinish_ExteriorColorMatchDescription Is Nothing) Then
					winProps.Q367_ColorFinish_ExteriorColorMatchDescription.Visible = true
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									' Logged only on the path where the description was actually
									' shown.
									SharedLibrary.AddQAScriptHistory( 7722, "Color / Finish", "Exterior Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
						End If
				End If 
			End If
		End If 
'		Answer "Other Gentek Color"
		If CBool(winProps.QV329_ColorFinish_ExteriorColorAnswer = "Other Gentek Color") Then
'        Code Condition CF_QuestionVisibleAndValueExterior_Color
			If( winProps.CFNotSet_QuestionVisibleAndValueExterior_Color ) Then
				' The exterior colour answer holds one value, so at most one of these three
				' description blocks runs in a call. If CFNotSet_ is already false on entry, the
				' stored result is reused and CustomCondition is not called.
				winProps.CF_QuestionVisibleAndValueExterior_Color = CustomCondition("QuestionVisibleAndValueExterior_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleAndValueExterior_Color = false
			End If
			' Same gate as the "Color match" block, so a false condition hides this answer's
			' description path too.
			If( winProps.CF_QuestionVisibleAndValueExterior_Color ) Then
				If( Not winProps.Q367_ColorFinish_ExteriorColorMatchDescription Is Nothing) Then
					winProps.Q367_ColorFinish_ExteriorColorMatchDescription.Visible = true
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 7846, "Color / Finish", "Exterior Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
						End If
				End If 
			End If
		End If 
'		Answer "Reproduction of Color Match"
		If CBool(winProps.QV329_ColorFinish_ExteriorColorAnswer = "Reproduction of Color Match") Then
'        Code Condition CF_QuestionVisibleAndValueExterior_Color
			If( winProps.CFNotSet_QuestionVisibleAndValueExterior_Color ) Then
				' Third copy of the same pattern. Any further answer that should reveal the
				' description needs the whole cache check as well, so the condition is computed
				' before CF_ is read.
				winProps.CF_QuestionVisibleAndValueExterior_Color = CustomCondition("QuestionVisibleAndValueExterior_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleAndValueExterior_Color = false
			End If
			' Until the cache check above has run, CF_ has no evaluated value, which is why every
			' block performs it before reading.
			If( winProps.CF_QuestionVisibleAndValueExterior_Color ) Then
				If( Not winProps.Q367_ColorFinish_ExteriorColorMatchDescription Is Nothing) Then
					winProps.Q367_ColorFinish_ExteriorColorMatchDescription.Visible = true
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 7855, "Color / Finish", "Exterior Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
						End If
				End If 
			End If
		End If 
'		Answer "Color match"
		Dim exteriorKickPanelMatch As Boolean = CBool(winProps.QV368_ColorFinish_ExteriorKickPanelColorAnswer = "Color match")
		' Folds three answer tests into one Boolean, each confirmed by the shared kick-panel
		' condition, and then acts once below. The starting value is true only for "Color match".
		If( exteriorKickPanelMatch ) Then
'        Code Condition CF_QuestionVisibleExterior_Kick_Panel_Color
			If( winProps.CFNotSet_QuestionVisibleExterior_Kick_Panel_Color ) Then
				' Evaluated at most once while the flag is set. The two later steps reuse this
				' value if they run.
				winProps.CF_QuestionVisibleExterior_Kick_Panel_Color = CustomCondition("QuestionVisibleExterior_Kick_Panel_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleExterior_Kick_Panel_Color = false
			End If
			' Replaces the answer match with the condition result. A matching answer with a false
			' condition therefore leaves the Boolean false, and the next tests run.
			exteriorKickPanelMatch = winProps.CF_QuestionVisibleExterior_Kick_Panel_Color
		End If
		' Runs only when the previous step did not settle on true. Trace "Color match" with the
		' condition false: the Boolean becomes false at the line above, this step compares against
		' the second answer and fails, and the third step fails too, so the description stays as
		' it was.
		If Not(exteriorKickPanelMatch) Then
			' Overwrites the Boolean with a fresh answer test, discarding the earlier false.
			exteriorKickPanelMatch = CBool(winProps.QV368_ColorFinish_ExteriorKickPanelColorAnswer = "Other Gentek Color")
			If( exteriorKickPanelMatch ) Then
'            Code Condition CF_QuestionVisibleExterior_Kick_Panel_Color
				If( winProps.CFNotSet_QuestionVisibleExterior_Kick_Panel_Color ) Then
					' If step one already evaluated the condition, the flag is false and this
					' block is skipped.
					winProps.CF_QuestionVisibleExterior_Kick_Panel_Color = CustomCondition("QuestionVisibleExterior_Kick_Panel_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
					winProps.CFNotSet_QuestionVisibleExterior_Kick_Panel_Color = false
				End If
				' The condition result again decides the outcome, not the answer match alone.
				exteriorKickPanelMatch = winProps.CF_QuestionVisibleExterior_Kick_Panel_Color
			End If
		End If 
		' Third step. Trace "Reproduction of Color Match" with the condition true: steps one and
		' two leave the Boolean false, this line sets it true, and the condition keeps it true, so
		' the description is shown below.
		If Not(exteriorKickPanelMatch) Then
			exteriorKickPanelMatch = CBool(winProps.QV368_ColorFinish_ExteriorKickPanelColorAnswer = "Reproduction of Color Match")
			' Only this answer value reaches the condition check in this step.
			If( exteriorKickPanelMatch ) Then
'            Code Condition CF_QuestionVisibleExterior_Kick_Panel_Color
				If( winProps.CFNotSet_QuestionVisibleExterior_Kick_Panel_Color ) Then
					winProps.CF_QuestionVisibleExterior_Kick_Panel_Color = CustomCondition("QuestionVisibleExterior_Kick_Panel_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
					winProps.CFNotSet_QuestionVisibleExterior_Kick_Panel_Color = false
				End If
				' Cached by an earlier step or just computed. Either way it is the same stored
				' value.
				exteriorKickPanelMatch = winProps.CF_QuestionVisibleExterior_Kick_Panel_Color
			End If
		End If 
		' True only when the kick-panel answer is one of the three listed values and the
		' kick-panel condition holds.
		If( exteriorKickPanelMatch ) Then
			If( Not winProps.Q369_ColorFinish_ExteriorKickPanelColorMatchDescription Is Nothing) Then
				winProps.Q369_ColorFinish_ExteriorKickPanelColorMatchDescription.Visible = true
				' Unlocked together with being shown, matching the other kick-panel rules.
				winProps.Q369_ColorFinish_ExteriorKickPanelColorMatchDescription.Locked = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								' Logs the show once, however many steps were needed to decide it.
								SharedLibrary.AddQAScriptHistory( 61413, "Color / Finish", "Exterior Kick Panel Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If
'		Answer "No"
		If CBool(winProps.QV325_ColorFinish_PaintAnswer = "No") Then
			' Paint answer "No" hides Interior Color. Several independent rules below also hide it
			' and none in this method shows it, so any single match is enough.
			If( Not winProps.Q330_ColorFinish_InteriorColor Is Nothing) Then
				winProps.Q330_ColorFinish_InteriorColor.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5841, "Color / Finish", "Interior Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Exterior"
		If( winProps.iPType = ProductTypes.exteriorFrenchDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) OrElse( winProps.iPType = ProductTypes.exteriorFrenchDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) Then
			' This rule tests iPType rather than iBasePType. It hides Interior Color for an
			' exterior French door whose paint answer is "Exterior" or "Yes (Exterior and Interior
			' Same)".
			If( Not winProps.Q330_ColorFinish_InteriorColor Is Nothing) Then
				winProps.Q330_ColorFinish_InteriorColor.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 74629, "Color / Finish", "Interior Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Unanswered"
		If CBool(winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Unanswered") Then
			' Hides Interior Color whenever the interior paint colour question is unanswered,
			' whatever the paint answer.
			If( Not winProps.Q330_ColorFinish_InteriorColor Is Nothing) Then
				winProps.Q330_ColorFinish_InteriorColor.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5843, "Color / Finish", "Interior Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Interior painted different colors"
		If CBool(winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") Then
			' With interior parts painted different colours, the single Interior Color question is
			' hidden. The interior kick panel rule below may then show its own colour question.
			If( Not winProps.Q330_ColorFinish_InteriorColor Is Nothing) Then
				winProps.Q330_ColorFinish_InteriorColor.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5844, "Color / Finish", "Interior Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Exterior"
		If( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Unanswered")) OrElse( winProps.iBasePType = ProductTypes.patioDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) OrElse( winProps.iBasePType = ProductTypes.patioDoorSet AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) OrElse( winProps.iBasePType = ProductTypes.singleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) OrElse( winProps.iBasePType = ProductTypes.doubleSwingDoor AndAlso  CBool(winProps.QV325_ColorFinish_PaintAnswer = "Exterior")) Then
			' Same four base door types as the first rule, but paint answers Same, Unanswered or
			' Exterior hide Interior Color. Example: a double swing door answered "Yes (Exterior
			' and Interior Same)" matches both this rule and the first, so both Exterior Color and
			' Interior Color end up hidden.
			If( Not winProps.Q330_ColorFinish_InteriorColor Is Nothing) Then
				winProps.Q330_ColorFinish_InteriorColor.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 12703, "Color / Finish", "Interior Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Interior painted different colors"
		If CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso Not(CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite")) AndAlso Not(CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set")) AndAlso Not(CBool(winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite")) AndAlso  CBool(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso  CBool(winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") Then
			' Interior counterpart of the exterior kick panel rule, using the same sidelite and
			' internal-only tests but requiring interior paint colour "Interior painted different
			' colors".
			If( Not winProps.Q370_ColorFinish_InteriorKickPanelColor Is Nothing) Then
				winProps.Q370_ColorFinish_InteriorKickPanelColor.Visible = true
				winProps.Q370_ColorFinish_InteriorKickPanelColor.Locked = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								' Recorded as Shown after the show and unlock.
								SharedLibrary.AddQAScriptHistory( 61406, "Color / Finish", "Interior Kick Panel Color", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Color match"
		If CBool(winProps.QV330_ColorFinish_InteriorColorAnswer = "Color match") Then
'        Code Condition CF_QuestionVisibleInterior_Color
			If( winProps.CFNotSet_QuestionVisibleInterior_Color ) Then
				' Lazily evaluated and cached like the exterior conditions, but under its own name
				' and its own flag pair.
				winProps.CF_QuestionVisibleInterior_Color = CustomCondition("QuestionVisibleInterior_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleInterior_Color = false
			End If
			' Only the "Color match" answer is gated by this condition.
			If( winProps.CF_QuestionVisibleInterior_Color ) Then
				If( Not winProps.Q371_ColorFinish_InteriorColorMatchDescription Is Nothing) Then
					winProps.Q371_ColorFinish_InteriorColorMatchDescription.Visible = true
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 7729, "Color / Finish", "Interior Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
						End If
				End If 
			End If
		End If 
'		Answer "Other Gentek Color"
		If CBool(winProps.QV330_ColorFinish_InteriorColorAnswer = "Other Gentek Color") Then
			' The second and third colour-match answers show Interior Color Match Description
			' without consulting CF_QuestionVisibleInterior_Color. For this question, the custom
			' condition gates only "Color match".
			If( Not winProps.Q371_ColorFinish_InteriorColorMatchDescription Is Nothing) Then
				winProps.Q371_ColorFinish_InteriorColorMatchDescription.Visible = true
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 7867, "Color / Finish", "Interior Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Reproduction of Color Match"
		If CBool(winProps.QV330_ColorFinish_InteriorColorAnswer = "Reproduction of Color Match") Then
			' The same ungated show, for "Reproduction of Color Match".
			If( Not winProps.Q371_ColorFinish_InteriorColorMatchDescription Is Nothing) Then
				winProps.Q371_ColorFinish_InteriorColorMatchDescription.Visible = true
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 7868, "Color / Finish", "Interior Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Box to Box - Modular"
		If CBool(winProps.iPType <> ProductTypes.siteScreens) AndAlso  CBool(winProps.iPType <> ProductTypes.bayWindow) AndAlso  CBool(winProps.iPType <> ProductTypes.patioDoor) AndAlso  CBool(winProps.iPType <> ProductTypes.gableSet) AndAlso  CBool(winProps.iPType <> ProductTypes.entranceDoor) AndAlso  CBool(winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then
			' Same type exclusions and modular test as the Exterior Post Color rule, here hiding
			' Interior Post Color.
			If( Not winProps.Q249_ColorFinish_InteriorPostColor Is Nothing) Then
				winProps.Q249_ColorFinish_InteriorPostColor.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 56407, "Color / Finish", "Interior Post Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Color match"
		Dim interiorKickPanelMatch As Boolean = CBool(winProps.QV372_ColorFinish_InteriorKickPanelColorAnswer = "Color match")
		' Same three-step fold as the exterior kick panel, using the interior condition and its
		' own cache fields.
		If( interiorKickPanelMatch ) Then
'        Code Condition CF_QuestionVisibleInterior_Kick_Panel_Color
			If( winProps.CFNotSet_QuestionVisibleInterior_Kick_Panel_Color ) Then
				winProps.CF_QuestionVisibleInterior_Kick_Panel_Color = CustomCondition("QuestionVisibleInterior_Kick_Panel_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
				winProps.CFNotSet_QuestionVisibleInterior_Kick_Panel_Color = false
			End If
			' A false condition resets the Boolean so the remaining answer tests still run.
			interiorKickPanelMatch = winProps.CF_QuestionVisibleInterior_Kick_Panel_Color
		End If
		If Not(interiorKickPanelMatch) Then
			' Reached only when step one did not yield true.
			interiorKickPanelMatch = CBool(winProps.QV372_ColorFinish_InteriorKickPanelColorAnswer = "Other Gentek Color")
			If( interiorKickPanelMatch ) Then
'            Code Condition CF_QuestionVisibleInterior_Kick_Panel_Color
				If( winProps.CFNotSet_QuestionVisibleInterior_Kick_Panel_Color ) Then
					winProps.CF_QuestionVisibleInterior_Kick_Panel_Color = CustomCondition("QuestionVisibleInterior_Kick_Panel_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
					winProps.CFNotSet_QuestionVisibleInterior_Kick_Panel_Color = false
				End If
				' The shared cache means CustomCondition runs at most once across these steps.
				interiorKickPanelMatch = winProps.CF_QuestionVisibleInterior_Kick_Panel_Color
			End If
		End If 
		If Not(interiorKickPanelMatch) Then
			' Last answer tested. If it fails, the Boolean stays false and nothing is changed
			' below.
			interiorKickPanelMatch = CBool(winProps.QV372_ColorFinish_InteriorKickPanelColorAnswer = "Reproduction of Color Match")
			If( interiorKickPanelMatch ) Then
'            Code Condition CF_QuestionVisibleInterior_Kick_Panel_Color
				If( winProps.CFNotSet_QuestionVisibleInterior_Kick_Panel_Color ) Then
					winProps.CF_QuestionVisibleInterior_Kick_Panel_Color = CustomCondition("QuestionVisibleInterior_Kick_Panel_Color", new CustomWindowQuestionFilterConditionParam(SourceWindow))
					winProps.CFNotSet_QuestionVisibleInterior_Kick_Panel_Color = false
				End If
				interiorKickPanelMatch = winProps.CF_QuestionVisibleInterior_Kick_Panel_Color
			End If
		End If 
		' Shown and unlocked only for a listed answer confirmed by the interior kick-panel
		' condition.
		If( interiorKickPanelMatch ) Then
			If( Not winProps.Q373_ColorFinish_InteriorKickPanelColorMatchDescription Is Nothing) Then
				winProps.Q373_ColorFinish_InteriorKickPanelColorMatchDescription.Visible = true
				winProps.Q373_ColorFinish_InteriorKickPanelColorMatchDescription.Locked = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 61414, "Color / Finish", "Interior Kick Panel Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Wood"
		If( winProps.iBasePType = ProductTypes.fixedWindow AndAlso  winProps.iPConf = ProductConfigurations.notSet AndAlso  CBool(winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Wood")) Then
'			Answer "Wood Inside"
			If CBool(winProps.QV97_Frame_InteriorFrameMaterialAnswer = "Wood Inside") Then
'				Answer "No Door Stopper"
				If CBool(winProps.QV85_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper") Then
'					Answer "PVC Capped Wood Brickmould, Ext Sill 1 1/4""
					If Not(CBool(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")) AndAlso Not(CBool(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""")) AndAlso Not(CBool(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")) AndAlso Not(CBool(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")) AndAlso Not(CBool(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso Not(CBool(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""")) Then
						' Reached only through a nested chain. The base type must be a fixed
						' window with an unset configuration, the exterior frame "Wood", the
						' interior frame "Wood Inside" and the moulding "No Door Stopper". The
						' brickmould answer must then be none of the six values listed. Because
						' "Unanswered" is one of them, the question must have been answered with
						' some other option. Doubled quotes inside the literals stand for one
						' quote character in the answer text.
						If( Not winProps.Q256_ColorFinish_FrameOptionsColor Is Nothing) Then
							winProps.Q256_ColorFinish_FrameOptionsColor.Visible = false
								If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
											' Logged only when the whole nested chain matched.
											SharedLibrary.AddQAScriptHistory( 42175, "Color / Finish", "Frame Options Color", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
								End If 
						End If 
					End If 
				End If 
			End If 
		End If 
'		Answer "No"
		If CBool(winProps.QV325_ColorFinish_PaintAnswer = "No") Then
			' Interior Frame Paint Colors is hidden by any of five rules that follow: paint "No",
			' interior paint colour unanswered, interior painted all the same colour, interior
			' frame "Wood Inside", or paint "Yes (Exterior and Interior Same)". This method has no
			' rule that shows it.
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
				winProps.Q374_ColorFinish_InteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5845, "Color / Finish", "Interior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Unanswered"
		If CBool(winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Unanswered") Then
			' An unanswered interior paint colour hides the frame colours question, independent of
			' the paint answer.
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
				winProps.Q374_ColorFinish_InteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5846, "Color / Finish", "Interior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Interior painted all same color"
		If CBool(winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") Then
			' With one colour for the whole interior, the per-frame colour question is hidden.
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
				winProps.Q374_ColorFinish_InteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5848, "Color / Finish", "Interior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Wood Inside"
		If CBool(winProps.QV97_Frame_InteriorFrameMaterialAnswer = "Wood Inside") Then
			' This tests the frame material answer rather than a paint answer, so it applies even
			' when painting was requested.
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
				winProps.Q374_ColorFinish_InteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5851, "Color / Finish", "Interior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Yes (Exterior and Interior Same)"
		If CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") Then
			' This paint answer also hides Interior Frame Color Match Description below, but the
			' colour-match blocks that follow run later and can show it again.
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
				winProps.Q374_ColorFinish_InteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 9138, "Color / Finish", "Interior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
			' Example: with paint "Yes (Exterior and Interior Same)" and the frame paint colours
			' answer "Color match", the description is hidden here, then shown again by the next
			' block, so it ends visible.
			If( Not winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription Is Nothing) Then
				winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 9139, "Color / Finish", "Interior Frame Color Match Description", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Color match"
		If CBool(winProps.QV374_ColorFinish_InteriorFramePaintColorsAnswer = "Color match") Then
			' Runs after the hide above, so a colour-match answer on Interior Frame Paint Colors
			' overrides it. Moving this block earlier would reverse the final state.
			If( Not winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription Is Nothing) Then
				winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription.Visible = true
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 7730, "Color / Finish", "Interior Frame Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Other Gentek Color"
		If CBool(winProps.QV374_ColorFinish_InteriorFramePaintColorsAnswer = "Other Gentek Color") Then
			' The same override for the second colour-match answer.
			If( Not winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription Is Nothing) Then
				winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription.Visible = true
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 7870, "Color / Finish", "Interior Frame Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Reproduction of Color Match"
		If CBool(winProps.QV374_ColorFinish_InteriorFramePaintColorsAnswer = "Reproduction of Color Match") Then
			' The same override for "Reproduction of Color Match".
			If( Not winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription Is Nothing) Then
				winProps.Q375_ColorFinish_InteriorFrameColorMatchDescription.Visible = true
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 7871, "Color / Finish", "Interior Frame Color Match Description", "", SharedLibrary.QAHistoryActions.Shown, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Yes"
		If Not(CBool(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) Then
			' Any internal-only options answer except "Yes", including "Unanswered", hides five
			' answer codes of Interior Frame Paint Colors. The "Yes" case does not show them again
			' here, so they keep their prior visibility.
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
					' SetVisible with false removes one answer code without changing the
					' question's own Visible.
					winProps.Q374_ColorFinish_InteriorFramePaintColors.Answers.SetVisible(false , "ST-04D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 84528, "Color / Finish", "Interior Frame Paint Colors", "ST-04D", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
						End If
			End If 
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
					' Each code is handled independently, so removing a code from the list touches
					' only its own block.
					winProps.Q374_ColorFinish_InteriorFramePaintColors.Answers.SetVisible(false , "ST-03D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 84529, "Color / Finish", "Interior Frame Paint Colors", "ST-03D", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
						End If
			End If 
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
					winProps.Q374_ColorFinish_InteriorFramePaintColors.Answers.SetVisible(false , "ST-05D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 84530, "Color / Finish", "Interior Frame Paint Colors", "ST-05D", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
						End If
			End If 
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
					winProps.Q374_ColorFinish_InteriorFramePaintColors.Answers.SetVisible(false , "ST-02D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									' Hidden entries carry the code, so the history shows exactly
									' which choices were removed.
									SharedLibrary.AddQAScriptHistory( 84531, "Color / Finish", "Interior Frame Paint Colors", "ST-02D", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
						End If
			End If 
			If( Not winProps.Q374_ColorFinish_InteriorFramePaintColors Is Nothing) Then
					winProps.Q374_ColorFinish_InteriorFramePaintColors.Answers.SetVisible(false , "ST-01D")
						If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
									SharedLibrary.AddQAScriptHistory( 84532, "Color / Finish", "Interior Frame Paint Colors", "ST-01D", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
						End If
			End If 
		End If 
'		Answer "No"
		If CBool(winProps.QV325_ColorFinish_PaintAnswer = "No") Then
			' Exterior Frame Paint Colors is hidden for paint "No", for paint "Yes (Exterior and
			' Interior Same)", or when the exterior paint colour is unanswered. No block here
			' shows it.
			If( Not winProps.Q376_ColorFinish_ExteriorFramePaintColors Is Nothing) Then
				winProps.Q376_ColorFinish_ExteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5813, "Color / Finish", "Exterior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Yes (Exterior and Interior Same)"
		If CBool(winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") Then
			' When both sides share one paint, the per-frame exterior colour question is hidden.
			If( Not winProps.Q376_ColorFinish_ExteriorFramePaintColors Is Nothing) Then
				winProps.Q376_ColorFinish_ExteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 8964, "Color / Finish", "Exterior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
'		Answer "Unanswered"
		If CBool(winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Unanswered") Then
			' Final rule. An unanswered exterior paint colour hides the frame colours question
			' whatever the paint answer is.
			If( Not winProps.Q376_ColorFinish_ExteriorFramePaintColors Is Nothing) Then
				winProps.Q376_ColorFinish_ExteriorFramePaintColors.Visible = false
					If( ParadigmPlusAppConfig.CanViewQAScriptHistory)
								SharedLibrary.AddQAScriptHistory( 5814, "Color / Finish", "Exterior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.Hidden, "NoValue", winProps.oWindow)
					End If 
			End If 
		End If 
	End Sub

	#End Region  

	End Class
