' Filtering rules that narrow which questions and answer choices a window's configuration form
' offers, based on answers already recorded on winProps. Each rule method reads the unit type
' answer, and in one rule the door glass family answer. For every question object that is present,
' it hides or shows named answer choices through Answers.SetVisible, or hides a whole question.
' After each change, when CanViewQAScriptHistory is set, the same section, question and answer
' labels go to SharedLibrary.AddQAScriptHistory with the matching Visible or Invisible action and
' the window.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ZALDETIA.Components
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Instrumentation
Imports ZALDETIA.Core
Imports ZALDETIA.UserInterface
Imports ZALDETIA.UserInterface.Winforms
Imports ZALDETIA.Utilities
Imports WeltaRia.Vba
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports WeltaRia.UserInterface

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering

	''' <summary>
	''' For a "Commodity Door" or "Promo Plus" unit, this rule removes eleven choices from the door
	''' glass family question. Only those named choices change; any other glass family answers keep
	''' their current visibility.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub WindowQuestionFiltering_R56908(ByVal SourceWindow As AWindow, ByVal wrapProps as WrapInfo_WNF, _
						ByVal winProps as WindowInfo_WNF, ByVal wsProps as WindowSetInfo_WNF)
		' The text must match exactly. Any other unit type answer, including an empty one, skips
		' the rule and leaves every choice as it was.
		If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" _
				Or winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then
			' The question object can be Nothing when the window has no such question. The check
			' is repeated before every choice so that an absent question simply skips that step.
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Novatech Complete Line Glass")
				' History is written only after the hide has run and only when the flag is on.
				' Each entry repeats the literal labels of the choice just hidden, so a new block
				' must keep the call and its labels in step.
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33438, "Door Panel", "Door Glass Family", "Novatech Complete Line Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Novatech Quick Ship Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33439, "Door Panel", "Door Glass Family", "Novatech Quick Ship Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Specialty Quick Ship Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33440, "Door Panel", "Door Glass Family", "Specialty Quick Ship Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Trimlite Quick Ship Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33441, "Door Panel", "Door Glass Family", "Trimlite Quick Ship Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Verre Quick Ship Select")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33442, "Door Panel", "Door Glass Family", "Verre Quick Ship Select", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Vitre-Art Quick Ship Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33443, "Door Panel", "Door Glass Family", "Vitre-Art Quick Ship Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Specialty Complete Line Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33444, "Door Panel", "Door Glass Family", "Specialty Complete Line Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Trimlite Complete Line Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33445, "Door Panel", "Door Glass Family", "Trimlite Complete Line Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Verre Complete Line Select")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33446, "Door Panel", "Door Glass Family", "Verre Complete Line Select", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Vitre-Art Complete Line Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33447, "Door Panel", "Door Glass Family", "Vitre-Art Complete Line Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
				winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "ODL Complete Line Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(66347, "Door Panel", "Door Glass Family", "ODL Complete Line Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' For the same two unit types, this rule trims moulding, glazing method, glass size, glazing
	''' type and exterior frame choices in three blocks. The last block first hides "Custom Door
	''' Glass" and then shows "Unanswered" on the same question.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub WindowQuestionFiltering_R56914(ByVal SourceWindow As AWindow, ByVal wrapProps as WrapInfo_WNF, _
						ByVal winProps as WindowInfo_WNF, ByVal wsProps as WindowSetInfo_WNF)
		If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" _
				Or winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then
			If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
				winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33627, "Door Panel", "Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			' The sidelite moulding question is a separate object from the door moulding question.
			' It gets the same "PVC Interior / Aluminum Ext" choice hidden under its own null
			' check.
			If Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing Then
				winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(50714, "Sidelite Panel", "Sidelite Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q137_DoorPanel_StandardGlazingMethod Is Nothing Then
				winProps.Q137_DoorPanel_StandardGlazingMethod.Answers.SetVisible(False, "Triple Sealed Unit")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33637, "Door Panel", "Standard Glazing Method", "Triple Sealed Unit", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
		End If

		' AndAlso binds tighter than OrElse, so this reads as (Commodity Door and cut-out glass
		' family) or (Promo Plus and cut-out glass family). For example, "Promo Plus" with "Cut
		' Out - No Glass, With Glass Moulding" satisfies the second pair and hides the half moon
		' size. "Commodity Door" with any other glass family matches neither pair and changes
		' nothing.
		If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" _
				AndAlso winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" _
			OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" _
				AndAlso winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" Then
			If Not winProps.Q57_DoorPanel_GlassSize Is Nothing Then
				winProps.Q57_DoorPanel_GlassSize.Answers.SetVisible(False, "21 5/8 x 9 3/4 Half Moon")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(53221, "Door Panel", "Glass Size", "21 5/8 x 9 3/4 Half Moon", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
		End If
		' This condition repeats the one at the start of the method. Its steps run after the half
		' moon check, so both blocks apply independently to the same window.
		If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" _
				Or winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then
			If Not winProps.Q140_DoorPanel_StandardGlazingType Is Nothing Then
				winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Custom Door Glass")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(33638, "Door Panel", "Standard Glazing Type", "Custom Door Glass", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q31_Frame_ExteriorFrameMaterial Is Nothing Then
				winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Capped Outside")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(35766, "Frame", "Exterior Frame Material", "Aluminum Capped Outside", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If

			' This step makes "Unanswered" visible no matter what state it had on entry. Because
			' it runs after "Custom Door Glass" is hidden, the question still keeps an unanswered
			' choice, and the history entry records a Visible action rather than Invisible.
			If Not winProps.Q140_DoorPanel_StandardGlazingType Is Nothing Then
				winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(True, "Unanswered")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 SharedLibrary.AddQAScriptHistory(55094, "Door Panel", "Standard Glazing Type", "Unanswered", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' This rule applies to every window with no answer test. It runs WindowQuestionFiltering_S1
	''' first and then hides the paint question.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub WindowQuestionFiltering_R71855(ByVal SourceWindow As AWindow, ByVal wrapProps as WrapInfo_WNF, _
						ByVal winProps as WindowInfo_WNF, ByVal wsProps as WindowSetInfo_WNF)
		' The If True wrapper always runs. The call hands over all four arguments unchanged so the
		' shared routine sees the same window state.
		If True Then
			WindowQuestionFiltering_S1(SourceWindow, wrapProps, winProps, wsProps)
		End If
		' Because this block runs after WindowQuestionFiltering_S1, the paint question always ends
		' this method hidden, whatever S1 left it as.
		If True Then
			If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
				' This sets Visible on the question itself rather than calling SetVisible on one
				' answer, so the whole paint question disappears instead of a single choice.
				winProps.Q252_ColorFinish_Paint.Visible = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					 ' The answer label is an empty string because no single choice is involved;
					 ' the entry describes the question as a whole.
					 SharedLibrary.AddQAScriptHistory(71921, "Color / Finish", "Paint", "", SharedLibrary.QAHistoryActions.Invisible, "", winProps.oWindow)
				End If
			End If
		End If
	End Sub
End Class
