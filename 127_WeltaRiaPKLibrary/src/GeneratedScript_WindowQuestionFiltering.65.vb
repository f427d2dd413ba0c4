' Applies visibility rules to a window's configuration questions. The entry routine reads the
' current answers from the window properties. It then hides individual answer options or whole
' questions, and in one case shows and unlocks a question. Each change is guarded by a null check
' on the question object, so a question absent from this window is skipped together with its
' history entry. Depending on the extension material, door configuration, glazing method and
' screen setup, the entry routine also hands off to further rule routines; the two shown here
' narrow the jamb extension width and application method options.
Imports System
Imports System.Runtime.CompilerServices
Imports WeltaRia.CommonLibrary
Imports WeltaRia.CS
Imports WeltaRia.CS.AccessoryProvider
Imports WeltaRia.CSTypes
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.GridLib
Imports WeltaRia.GridLib.Common
Imports System.Data.SqlClient
Imports WeltaRia.DataAccessLayer.MicroCDP
Imports WeltaRia.DynamicBubbles
Imports WeltaRia.AccessoryProvider

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering
	
	''' <summary>
	''' Entry rule routine: it applies its own checks from top to bottom, then dispatches to
	''' sub-rules at the end. Only winProps is read here; all four parameters are passed unchanged
	''' to every sub-rule.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub WindowQuestionFiltering_R59917(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
		
		
		' Unconditional block: the Assembled option of Unit Type Assembly is hidden on every run
		' whenever the question exists.
		If True Then
			If winProps.Q259_UnitType_Assembly IsNot Nothing Then
				winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Assembled")
				' History is written only when script history viewing is enabled. The hide on the
				' line above happens either way, and the empty string and the window are passed
				' through with the identifier, category, question, answer and action.
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(59918, "Unit Type", "Assembly", "Assembled", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		

		' Knocked Down stays available only when the internal-only additional options answer is
		' exactly Yes; any other answer hides it.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
			If winProps.Q259_UnitType_Assembly IsNot Nothing Then
				winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66133, "Unit Type", "Assembly", "Knocked Down", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		

		' The condition reduces to: jamb width is not the jamb-extension option, or the extension
		' material is Aluminum. For example, Other (Jamb Extension Included) with Plywood-PVC
		' fails both parts, so PVC Capped Inside stays visible.
		If winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" OrElse (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV351_Frame_LumaExtensionMaterialAnswer = "Aluminum") Then
			If winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing Then
				winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "PVC Capped Inside")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(59934, "Frame", "Interior Frame Material", "PVC Capped Inside", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' Both parts must hold to hide Wood Inside. An internal-only answer of Yes, or the
		' jamb-extension width, keeps the option visible.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" Then
			If winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing Then
				winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "Wood Inside")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(59935, "Frame", "Interior Frame Material", "Wood Inside", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' Aluminum Interior is hidden only when the jamb-extension width is combined with
		' Plywood-PVC. That is the same case in which the rule above leaves PVC Capped Inside
		' visible.
		If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV351_Frame_LumaExtensionMaterialAnswer = "Plywood-PVC" Then
			If winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing Then
				winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Interior")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65088, "Frame", "Interior Frame Material", "Aluminum Interior", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' For a half door the whole Exterior Aluminum Base Color question is hidden rather than
		' one option, so the history entry passes an empty answer text.
		If winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
			If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
				winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Visible = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66079, "Base Color", "Exterior Aluminum Base Color", "", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' Reinforced Meeting Sash is hidden for either exterior-set-only glazing method. The
		' half-door rule below can hide it again under its own history identifier, so two entries
		' may be logged in one run.
		If winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" Then
			If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
				winProps.Q352_Hardware_ReinforcedMeetingSash.Visible = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(59944, "Hardware", "Reinforced Meeting Sash", "", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		If winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
			If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
				winProps.Q352_Hardware_ReinforcedMeetingSash.Visible = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84027, "Hardware", "Reinforced Meeting Sash", "", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
			' A half door also removes the Other (Jamb Extension Included) option from the Jamb
			' Width question.
			If winProps.Q76_Frame_JambWidth IsNot Nothing Then
				winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "Other (Jamb Extension Included)")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84333, "Frame", "Jamb Width", "Other (Jamb Extension Included)", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' The extension material answer selects at most one of these two jamb-extension sub-rules,
		' because a single answer cannot equal both Aluminum and Plywood-PVC.
		If winProps.QV351_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then WindowQuestionFiltering_R84271(SourceWindow, wrapProps, winProps, wsProps)
		If winProps.QV351_Frame_LumaExtensionMaterialAnswer = "Plywood-PVC" Then WindowQuestionFiltering_R84279(SourceWindow, wrapProps, winProps, wsProps)
		' This is the same exterior-set-only test as the meeting sash rule, applied here to hide
		' the whole Interior PVC J Trim question.
		If winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" Then
			If winProps.Q314_Frame_InteriorPVCJTrim34 IsNot Nothing Then
				winProps.Q314_Frame_InteriorPVCJTrim34.Visible = False
				' Doubled quotes inside the literal produce the quote marks in the logged question
				' name.
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(59946, "Frame", "Interior PVC ""J"" Trim 3/4""", "", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' This is the one rule here that makes a question visible and unlocked rather than hiding
		' something. It requires the AccentOrbit product type, series 18 and a screen option of
		' None, and it is logged as a Default_Value action.
		If winProps.iPType = WeltaRia.ProductTypes.AccentOrbit AndAlso winProps.iSeriesID = 18 AndAlso winProps.QV304_Screen_ScreenOptionAnswer = "None" Then
			If winProps.Q353_Screen_LumaPanelSetup IsNot Nothing Then
				winProps.Q353_Screen_LumaPanelSetup.Visible = True
				winProps.Q353_Screen_LumaPanelSetup.Locked = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(60681, "Screen", "Luma Panel Setup", "", SharedLibrary.QAHistoryActions.Default_Value, "", winProps.oWindow)
			End If
		End If
		
		' AndAlso binds tighter than OrElse, so this reads as series 18 together with any of the
		' three thermo glazing methods. For example, series 18 with Exterior Set Only, Single does
		' not match, and the Sash Lock option stays visible.
		If winProps.iSeriesID = 18 AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" OrElse winProps.iSeriesID = 18 AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" OrElse winProps.iSeriesID = 18 AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" Then
			If winProps.Q354_Hardware_SashLock IsNot Nothing Then
				winProps.Q354_Hardware_SashLock.Answers.SetVisible(False, "Sash Lock")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(76129, "Hardware", "Sash Lock", "Sash Lock", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' R84083 runs when any one of seven conditions holds: the internal-only answer is not Yes,
		' the door is a half door, or the glazing method is any of the five listed set-only or
		' thermo choices.
		If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" OrElse winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" Then WindowQuestionFiltering_R84083(SourceWindow, wrapProps, winProps, wsProps)
		' The Interior Track screen configuration adds the R84089 rules.
		If winProps.QV308_Screen_LumaScreenConfigurationAnswer = "Interior Track" Then WindowQuestionFiltering_R84089(SourceWindow, wrapProps, winProps, wsProps)
		' The two door configurations are mutually exclusive, so at most one of R59904 and R59907
		' runs, and neither runs for any other door answer.
		If winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then WindowQuestionFiltering_R59904(SourceWindow, wrapProps, winProps, wsProps)
		If winProps.QV265_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" Then WindowQuestionFiltering_R59907(SourceWindow, wrapProps, winProps, wsProps)
	End Sub
	
	''' <summary>
	''' Sub-rule for Aluminum extension material. It narrows Other Jamb Extension Width by door
	''' configuration, then always removes Custom and three application methods. Each option has its
	''' own null check, so a missing question skips only that option and its history entry.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub WindowQuestionFiltering_R84271(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
		
		
		' A half door loses the 8 1/2, 9 1/2 and 10 inch widths. The 9 3/4, 8 3/4 and 10 1/2
		' options remain, and the complete-door block hides those instead.
		If winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/2"" Extended to Interior")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(68232, "Frame", "Other Jamb Extension Width", "8 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If			
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/2"" Extended to Interior")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(68233, "Frame", "Other Jamb Extension Width", "9 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If			
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10"" (Extended to Interior)")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(68234, "Frame", "Other Jamb Extension Width", "10"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' 10 1/4 is hidden for every door configuration whenever this sub-rule runs.
		If True Then
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/4"" (Extended to Interior)")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(68235, "Frame", "Other Jamb Extension Width", "10 1/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' A complete door loses the 9 3/4, 8 3/4 and 10 1/2 widths. The two door blocks split the
		' listed widths between them, and for any other door answer neither block runs.
		If winProps.QV265_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" Then
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 3/4"" (Extended to Interior)")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84273, "Frame", "Other Jamb Extension Width", "9 3/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If			
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 3/4"" Extended to Interior")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84274, "Frame", "Other Jamb Extension Width", "8 3/4"" Extended to Interior", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If			
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/2"" Extended to Interior")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84277, "Frame", "Other Jamb Extension Width", "10 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
		' Custom and the Applied 3 Sides, Loose 3 Sides and Loose 4 Sides application methods are
		' removed whenever the Aluminum sub-rule runs, regardless of door configuration.
		If True Then
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "Custom")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84275, "Frame", "Other Jamb Extension Width", "Custom", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If				
			If winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
				winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(False, "Applied 3 Sides")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84280, "Frame", "Interior Jamb Extension Application Method", "Applied 3 Sides", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If			
			If winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
				winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(False, "Loose 3 Sides")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84281, "Frame", "Interior Jamb Extension Application Method", "Loose 3 Sides", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If			
			If winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
				winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(False, "Loose 4 Sides")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84282, "Frame", "Interior Jamb Extension Application Method", "Loose 4 Sides", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Sub-rule for Plywood-PVC extension material. It unconditionally hides only the 9 1/8 option
	''' of Other Jamb Extension Width, with no split by door configuration.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub WindowQuestionFiltering_R84279(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
		
		
		If True Then
			If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
				winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/8"" Extended to Interior")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84278, "Frame", "Other Jamb Extension Width", "9 1/8"" Extended to Interior", SharedLibrary.QAHistoryActions.Not_Visible, "", winProps.oWindow)
			End If
		End If
		
	End Sub
	
End Class
