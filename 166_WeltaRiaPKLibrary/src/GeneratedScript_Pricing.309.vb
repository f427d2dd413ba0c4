' Caches, per window, the inputs that pricing code reads: a few identifying properties of the
' window and the configuration questions and answers attached to it. WindowInfo_ChoosePB7 copies
' its values as soon as it is constructed from a window. WindowInfo_PB7 exposes its state as
' public fields that separate init steps fill. Each InitQuestions step looks up one named question
' group on the window, fetches each question by display name, falls back to the parent window for
' any still missing, and then copies each found question's current answer into a plain field.
' Every step returns at once when oWindow is Nothing, leaving its fields at their defaults.
Imports System

Imports WeltaRia
Imports ZALDETIA.DB
Imports ZALDETIA.DB.Source.DDB
Imports ZALDETIA.DB.Core.DDB
Imports ZALDETIA.DB.Util.DDB
Imports ZALDETIA.DB.Interfaces.DDB

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

	Partial Private Class WindowInfo_ChoosePB7
		''' <summary>
		''' Copies the series ID and product type from the wrapped window into this object's fields.
		''' It is called from the constructor only after oWindow is assigned, so it must stay after
		''' that assignment.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			' A Nothing window is accepted; the object is then kept with iSeriesID and sPType at
			' whatever they held, which is 0 and Nothing on a new instance.
			If (oWindow Is Nothing) Then
				Exit Sub
			End If
			iSeriesID = oWindow.SeriesID
			' The product type is kept as text, so any later test against sPType is a string
			' comparison, not a comparison of the original value.
			sPType = oWindow.ProductType.ToString()
		End Sub
		''' <summary>
		''' Stores the window and derives the other fields from it in one step, so a caller never
		''' sees an instance whose derived fields disagree with oWindow.
		''' </summary>
		<JitInPKCaching()> _
		Sub New(ByVal oWindow As WeltaRia.AWindow)
			' This assignment must come before InitOtherFields, because that method reads
			' Me.oWindow and would otherwise find it Nothing and exit without setting anything.
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class

	Partial Private Class WindowInfo_PB7
		''' <summary>
		''' The window every init method reads; it must be assigned before any of them runs, or each
		''' one returns without filling anything.
		''' </summary>
		Public oWindow As WeltaRia.AWindow
		Public iSeriesID As Integer
		''' <summary>
		''' Grille pattern identifier taken from the window's grille pattern in InitOtherFields; it
		''' stays 0 when no pattern object is returned.
		''' </summary>
		Public iGPI As System.Int32
		''' <summary>
		''' Boolean flags, each False until assigned, so a flag that is never set reads as a
		''' negative answer.
		''' </summary>
		Public CF_IsClientIDR1101 As Boolean
		Public CF_IsIGLOOStockSize As Boolean
		Public CF_IsAllPVCSill As Boolean
		Public CF_IsClientIDR1478 As Boolean
		Public CF_IsClientIDR1618 As Boolean
		Public CF_IsClientGroupCASTLE As Boolean
		''' <summary>
		''' Fields prefixed CFNotSet_ appear for client-group flags, each declared directly before
		''' the CF_ flag of the same group name, and like them start as False.
		''' </summary>
		Public CFNotSet_IsClientGroupSOLVINO As Boolean
		Public CF_IsClientGroupSOLVINO As Boolean
		Public CFNotSet_IsClientGroupJALVIRIA As Boolean
		Public CF_IsClientGroupJALVIRIA As Boolean
		Public CFNotSet_IsClientGroupSELRIRO As Boolean
		Public CF_IsClientGroupSELRIRO As Boolean
		Public CF_isClientIDR5080 As Boolean
		Public CF_IsClientIDB6045 As Boolean
		Public CFNotSet_IsClientGroupPELVEVEX As Boolean
		Public CF_IsClientGroupPELVEVEX As Boolean
		Public CF_IsClientGroupRONAI As Boolean
		Public CFNotSet_IsClientGroupSYVALIX As Boolean
		Public CF_IsClientGroupSYVALIX As Boolean
		Public CFNotSet_IsClientGroupBELROLIX As Boolean
		Public CF_IsClientGroupBELROLIX As Boolean
		Public CFNotSet_IsClientGroupDORMERO As Boolean
		Public CF_IsClientGroupDORMERO As Boolean
		Public CF_IsClientGroupN1285 As Boolean
		Public CF_IsTypicalGrillePattern As Boolean
		Public CF_IsClientIDO4877 As Boolean
		Public CF_IsDirectSetMulledAsSidelite As Boolean
		Public CF_isTopliteJamb55925 As Boolean
		Public CF_isTopliteJamb9261225 As Boolean
		Public CF_isTopliteHeight61199 As Boolean
		Public CF_isTopliteHeight121999 As Boolean
		Public CF_isTopliteHeight202799 As Boolean
		Public CF_isTopliteHeight2836 As Boolean
		Public CF_isTopliteHeight101299 As Boolean
		Public CF_isTopliteHeight131999 As Boolean
		Public CF_isTopliteJamb055 As Boolean
		Public CF_isTopliteJamb63758825 As Boolean
		Public CF_isTopliteJamb9975 As Boolean
		Public CF_isTopliteJamb9825115 As Boolean
		Public CF_isTopliteJamb11625135 As Boolean
		Public CF_isTopliteJamb0975 As Boolean
		Public CF_isTopliteJamb9825135 As Boolean
		Public CF_ConfigurationContainsQuadSlider As Boolean
		Public CFNotSet_IsClientGroupSELRANEX As Boolean
		Public CF_IsClientGroupSELRANEX As Boolean
		Public CFNotSet_IsClientGroupTORNEBEX As Boolean
		Public CF_IsClientGroupTORNEBEX As Boolean
		Public CF_IsClientIDR1521 As Boolean
		Public CF_IsClientIDV1045 As Boolean
		Public CF_IsClientIDS9101 As Boolean
		Public CF_IsClientIDB9679 As Boolean
		Public CF_IsClientIDI4400 As Boolean
		''' <summary>
		''' Fields come in threes: a QuestionGroup, the Question objects found in it, and for each
		''' question a string holding its current answer's backend name. The group and question
		''' numbers in the names group related fields together.
		''' </summary>
		Public Group1_Frame As WeltaRia.QuestionGroup
		Public Q2_Frame_CompleteDoor As WeltaRia.Question
		Public QV2_Frame_CompleteDoorAnswer As System.String
		Public Q11_Frame_AnodizedSillExtension As WeltaRia.Question
		Public QV11_Frame_AnodizedSillExtensionAnswer As System.String
		Public Q12_Frame_BrickmouldorNailFin As WeltaRia.Question
		Public QV12_Frame_BrickmouldorNailFinAnswer As System.String
		Public Q13_Frame_ExteriorFrameMaterial As WeltaRia.Question
		Public QV13_Frame_ExteriorFrameMaterialAnswer As System.String
		Public Q14_Frame_OtherJambExtensionWidth As WeltaRia.Question
		Public QV14_Frame_OtherJambExtensionWidthAnswer As System.String
		Public Q15_Frame_InteriorFrameMaterial As WeltaRia.Question
		Public QV15_Frame_InteriorFrameMaterialAnswer As System.String
		Public Q16_Frame_InteriorJambExtensionApplicationMethod As WeltaRia.Question
		Public QV16_Frame_InteriorJambExtensionApplicationMethodAnswer As System.String
		''' <summary>
		''' This question has no string answer field here; InitQuestions1 reads its
		''' CurrentFloatValue instead of a backend answer name, because it takes a free numeric
		''' entry.
		''' </summary>
		Public Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric As WeltaRia.Question
		Public Q18_Frame_InteriorPVCJTrim34 As WeltaRia.Question
		Public QV18_Frame_InteriorPVCJTrim34Answer As System.String
		Public Q25_Frame_JambWidth As WeltaRia.Question
		Public QV25_Frame_JambWidthAnswer As System.String
		Public Q28_Frame_LumaExteriorFrameExtension As WeltaRia.Question
		Public QV28_Frame_LumaExteriorFrameExtensionAnswer As System.String
		Public Q29_Frame_LumaExtensionMaterial As WeltaRia.Question
		Public QV29_Frame_LumaExtensionMaterialAnswer As System.String
		Public Q39_Frame_BaseJambDepth As WeltaRia.Question
		Public QV39_Frame_BaseJambDepthAnswer As System.String
		Public Q44_Frame_SillType As WeltaRia.Question
		Public QV44_Frame_SillTypeAnswer As System.String
		Public Q45_Frame_SillFinish As WeltaRia.Question
		Public QV45_Frame_SillFinishAnswer As System.String
		Public Q68_Frame_TransomFrameMaterial As WeltaRia.Question
		Public QV68_Frame_TransomFrameMaterialAnswer As System.String
		Public Group3_Glass As WeltaRia.QuestionGroup
		Public Q4_Glass_GlazingMethod As WeltaRia.Question
		Public QV4_Glass_GlazingMethodAnswer As System.String
		Public Q9_Glass_ExteriorPanelGlassType As WeltaRia.Question
		Public QV9_Glass_ExteriorPanelGlassTypeAnswer As System.String
		Public Q10_Glass_InteriorPanelGlassType As WeltaRia.Question
		Public QV10_Glass_InteriorPanelGlassTypeAnswer As System.String
		Public Q36_Glass_GlassType As WeltaRia.Question
		Public QV36_Glass_GlassTypeAnswer As System.String
		Public Group6_BaseColor As WeltaRia.QuestionGroup
		Public Q7_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
		Public QV7_BaseColor_ExteriorAluminumBaseColorAnswer As System.String
		Public Q8_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
		Public QV8_BaseColor_InteriorAluminumBaseColorAnswer As System.String
		Public Q41_BaseColor_BaseColor As WeltaRia.Question
		Public QV41_BaseColor_BaseColorAnswer As System.String
		Public Group19_Hardware As WeltaRia.QuestionGroup
		Public Q20_Hardware_KeyedOption As WeltaRia.Question
		Public QV20_Hardware_KeyedOptionAnswer As System.String
		Public Q21_Hardware_KeyedAlike As WeltaRia.Question
		Public QV21_Hardware_KeyedAlikeAnswer As System.String
		Public Q27_Hardware_ReinforcedMeetingSash As WeltaRia.Question
		Public QV27_Hardware_ReinforcedMeetingSashAnswer As System.String
		Public Q30_Hardware_SashLock As WeltaRia.Question
		Public QV30_Hardware_SashLockAnswer As System.String
		Public Q34_Hardware_CutPanelHandle As WeltaRia.Question
		Public QV34_Hardware_CutPanelHandleAnswer As System.String
		Public Q40_Hardware_LockType As WeltaRia.Question
		Public QV40_Hardware_LockTypeAnswer As System.String
		Public Q42_Hardware_SecurityBar As WeltaRia.Question
		Public QV42_Hardware_SecurityBarAnswer As System.String
		Public Q43_Hardware_Footlock As WeltaRia.Question
		Public QV43_Hardware_FootlockAnswer As System.String
		Public Q46_Hardware_LockColor As WeltaRia.Question
		Public QV46_Hardware_LockColorAnswer As System.String
		Public Q54_Hardware_LumaExteriorHandleColor As WeltaRia.Question
		Public QV54_Hardware_LumaExteriorHandleColorAnswer As System.String
		Public Q55_Hardware_LumaInteriorHandleColor As WeltaRia.Question
		Public QV55_Hardware_LumaInteriorHandleColorAnswer As System.String
		Public Group22_Screen As WeltaRia.QuestionGroup
		Public Q23_Screen_ScreenOption As WeltaRia.Question
		Public QV23_Screen_ScreenOptionAnswer As System.String
		Public Q26_Screen_ScreenMesh As WeltaRia.Question
		Public QV26_Screen_ScreenMeshAnswer As System.String
		Public Group31_UnitType As WeltaRia.QuestionGroup
		Public Q32_UnitType_OperatingPanelExteriorView As WeltaRia.Question
		Public QV32_UnitType_OperatingPanelExteriorViewAnswer As System.String
		Public Q33_UnitType_Assembly As WeltaRia.Question
		Public QV33_UnitType_AssemblyAnswer As System.String
		Public Q35_UnitType_ProductBranding As WeltaRia.Question
		Public QV35_UnitType_ProductBrandingAnswer As System.String
		Public Q53_UnitType_SliderPanelSets As WeltaRia.Question
		Public QV53_UnitType_SliderPanelSetsAnswer As System.String
		Public Q63_UnitType_OperationVenting As WeltaRia.Question
		Public QV63_UnitType_OperationVentingAnswer As System.String
		Public Q74_UnitType_TemplateRequired As WeltaRia.Question
		Public QV74_UnitType_TemplateRequiredAnswer As System.String
		Public Group37_Garden As WeltaRia.QuestionGroup
		Public Q38_Garden_DoorModel As WeltaRia.Question
		Public QV38_Garden_DoorModelAnswer As System.String
		Public Group47_ColorFinish As WeltaRia.QuestionGroup
		Public Q48_ColorFinish_Paint As WeltaRia.Question
		Public QV48_ColorFinish_PaintAnswer As System.String
		Public Q49_ColorFinish_InteriorColor As WeltaRia.Question
		Public QV49_ColorFinish_InteriorColorAnswer As System.String
		Public Q50_ColorFinish_ExteriorColor As WeltaRia.Question
		Public QV50_ColorFinish_ExteriorColorAnswer As System.String
		Public Q51_ColorFinish_PaintMortiseHandle As WeltaRia.Question
		Public QV51_ColorFinish_PaintMortiseHandleAnswer As System.String
		Public Q52_ColorFinish_PaintColor As WeltaRia.Question
		Public QV52_ColorFinish_PaintColorAnswer As System.String
		Public Q61_ColorFinish_PaintBellevueMobileSashExterior As WeltaRia.Question
		Public QV61_ColorFinish_PaintBellevueMobileSashExteriorAnswer As System.String
		Public Q70_ColorFinish_ExteriorPaintColor As WeltaRia.Question
		Public QV70_ColorFinish_ExteriorPaintColorAnswer As System.String
		Public Q71_ColorFinish_InteriorPaintColor As WeltaRia.Question
		Public QV71_ColorFinish_InteriorPaintColorAnswer As System.String
		Public Group64_DoorPanel As WeltaRia.QuestionGroup
		Public Q65_DoorPanel_StandardGlazingType As WeltaRia.Question
		Public QV65_DoorPanel_StandardGlazingTypeAnswer As System.String
		Public Q66_DoorPanel_StandardGlazingMethod As WeltaRia.Question
		Public QV66_DoorPanel_StandardGlazingMethodAnswer As System.String
		Public Q67_DoorPanel_EnergeticGlass As WeltaRia.Question
		Public QV67_DoorPanel_EnergeticGlassAnswer As System.String
		Public Q69_DoorPanel_DoorGlassFamily As WeltaRia.Question
		Public QV69_DoorPanel_DoorGlassFamilyAnswer As System.String
		Public Group72_Parts As WeltaRia.QuestionGroup
		Public Q73_Parts_PartReason As WeltaRia.Question
		Public QV73_Parts_PartReasonAnswer As System.String
		''' <summary>
		''' Width and height dimension objects of the window, declared alongside the question
		''' fields.
		''' </summary>
		Public D5_FrameWidthFree As WeltaRia.Dimension
		Public D24_FrameHeightFree As WeltaRia.Dimension
		''' <summary>
		''' Copies the window's series, shape, product type and base product type into plain fields,
		''' then resolves the grille pattern and collects glass objects. It reads only oWindow and
		''' does not depend on the InitQuestions steps, so their order relative to it does not
		''' matter.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If
			iSeriesID = oWindow.SeriesID
			iShape = oWindow.Shape
			iPType = oWindow.ProductType
			iBasePType = oWindow.BaseProductType
			' The pattern may come from this window or from its parent, per the method used, so a
			' child window without its own pattern can still report a GPI.
			Dim oPat As WeltaRia.AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
			' When no pattern is returned iGPI keeps its earlier value, so a result of 0 can mean
			' either no pattern or a pattern whose GPI is 0.
			If oPat IsNot Nothing Then iGPI = oPat.GPI
			' Glass objects of the window are gathered into oGlassList; what the two False
			' arguments select is decided inside AWindow.GetGlassObjects.
			oWindow.GetGlassObjects(oGlassList, False, False)
		End Sub
		''' <summary>
		''' Resolves every question of the Frame group in three passes: direct lookup on this
		''' window's group, fallback to the parent window for each question still Nothing, then
		''' copying each resolved question's current answer. The answer pass must run last so
		''' questions found only on the parent also contribute answers.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitQuestions1()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If
			' A Nothing group is treated as the group being absent on this window; every question
			' then stays Nothing for the parent fallback below. For example, if a window has no
			' Frame group but its parent does, all sixteen Frame questions come from the parent.
			Me.Group1_Frame = oWindow.QuestionGroups("Frame")
			If Me.Group1_Frame IsNot Nothing Then
				Q2_Frame_CompleteDoor = Me.Group1_Frame.Questions("Complete Door")
				Q11_Frame_AnodizedSillExtension = Me.Group1_Frame.Questions("Anodized Sill Extension")
				Q12_Frame_BrickmouldorNailFin = Me.Group1_Frame.Questions("Brickmould or Nail Fin")
				Q13_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")
				Q14_Frame_OtherJambExtensionWidth = Me.Group1_Frame.Questions("Other Jamb Extension Width")
				Q15_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
				Q16_Frame_InteriorJambExtensionApplicationMethod = Me.Group1_Frame.Questions("Interior Jamb Extension Application Method")
				Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Me.Group1_Frame.Questions("Custom Interior Jamb Extension Width")
				' Doubled quotes are how VB escapes a quote inside a string, so the name looked up
				' here contains literal quote marks around J and after 3/4.
				Q18_Frame_InteriorPVCJTrim34 = Me.Group1_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
				Q25_Frame_JambWidth = Me.Group1_Frame.Questions("Jamb Width")
				Q28_Frame_LumaExteriorFrameExtension = Me.Group1_Frame.Questions("Luma Exterior Frame Extension")
				Q29_Frame_LumaExtensionMaterial = Me.Group1_Frame.Questions("Luma Extension Material")
				Q39_Frame_BaseJambDepth = Me.Group1_Frame.Questions("Base Jamb Depth")
				Q44_Frame_SillType = Me.Group1_Frame.Questions("Sill Type")
				Q45_Frame_SillFinish = Me.Group1_Frame.Questions("Sill Finish")
				Q68_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions("Transom Frame Material")
			End If
			' The fallback only runs when a parent exists; for a top-level window any question
			' missing from its own group simply stays Nothing.
			If oWindow.ParentWindow IsNot Nothing Then
				' Receives the group that FindQuestion reports alongside the question; it is
				' reused and overwritten by every call and never read afterwards.
				Dim cpIgnore As WeltaRia.QuestionGroup = Nothing
				If Q2_Frame_CompleteDoor Is Nothing Then
					' The question field is passed as the last argument so FindQuestion can fill
					' it; if it still comes back Nothing, the answer pass below skips it. Each
					' call is guarded, so a question already found on this window is never
					' replaced by the parent's.
					oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", cpIgnore, Q2_Frame_CompleteDoor)
				End If
				If Q11_Frame_AnodizedSillExtension Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", cpIgnore, Q11_Frame_AnodizedSillExtension)
				End If
				If Q12_Frame_BrickmouldorNailFin Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", cpIgnore, Q12_Frame_BrickmouldorNailFin)
				End If
				If Q13_Frame_ExteriorFrameMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", cpIgnore, Q13_Frame_ExteriorFrameMaterial)
				End If
				If Q14_Frame_OtherJambExtensionWidth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", cpIgnore, Q14_Frame_OtherJambExtensionWidth)
				End If
				If Q15_Frame_InteriorFrameMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", cpIgnore, Q15_Frame_InteriorFrameMaterial)
				End If
				If Q16_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", cpIgnore, Q16_Frame_InteriorJambExtensionApplicationMethod)
				End If
				If Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", cpIgnore, Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
				End If
				If Q18_Frame_InteriorPVCJTrim34 Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", cpIgnore, Q18_Frame_InteriorPVCJTrim34)
				End If
				If Q25_Frame_JambWidth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", cpIgnore, Q25_Frame_JambWidth)
				End If
				If Q28_Frame_LumaExteriorFrameExtension Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", cpIgnore, Q28_Frame_LumaExteriorFrameExtension)
				End If
				If Q29_Frame_LumaExtensionMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", cpIgnore, Q29_Frame_LumaExtensionMaterial)
				End If
				If Q39_Frame_BaseJambDepth Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", cpIgnore, Q39_Frame_BaseJambDepth)
				End If
				If Q44_Frame_SillType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", cpIgnore, Q44_Frame_SillType)
				End If
				If Q45_Frame_SillFinish Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", cpIgnore, Q45_Frame_SillFinish)
				End If
				If Q68_Frame_TransomFrameMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", cpIgnore, Q68_Frame_TransomFrameMaterial)
				End If
			End If
			' Each answer field is assigned only when its question was resolved; otherwise it
			' keeps its earlier value, which is Nothing on a new instance. For example, if Sill
			' Type is found on neither window, QV44_Frame_SillTypeAnswer stays Nothing, while a
			' question taken from the parent yields the parent's current answer name.
			If (Q2_Frame_CompleteDoor IsNot Nothing) Then QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
			If (Q11_Frame_AnodizedSillExtension IsNot Nothing) Then QV11_Frame_AnodizedSillExtensionAnswer = Q11_Frame_AnodizedSillExtension.CurrentAnswerBackendName
			If (Q12_Frame_BrickmouldorNailFin IsNot Nothing) Then QV12_Frame_BrickmouldorNailFinAnswer = Q12_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
			If (Q13_Frame_ExteriorFrameMaterial IsNot Nothing) Then QV13_Frame_ExteriorFrameMaterialAnswer = Q13_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
			If (Q14_Frame_OtherJambExtensionWidth IsNot Nothing) Then QV14_Frame_OtherJambExtensionWidthAnswer = Q14_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
			If (Q15_Frame_InteriorFrameMaterial IsNot Nothing) Then QV15_Frame_InteriorFrameMaterialAnswer = Q15_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
			If (Q16_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing) Then QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = Q16_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
			' This one reads the question's numeric value instead of an answer name, matching the
			' free numeric entry the question takes.
			If (Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric IsNot Nothing) Then QV17_Frame_CustomInteriorJambExtensionWidthFloatValue = Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
			If (Q18_Frame_InteriorPVCJTrim34 IsNot Nothing) Then QV18_Frame_InteriorPVCJTrim34Answer = Q18_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
			If (Q25_Frame_JambWidth IsNot Nothing) Then QV25_Frame_JambWidthAnswer = Q25_Frame_JambWidth.CurrentAnswerBackendName
			If (Q28_Frame_LumaExteriorFrameExtension IsNot Nothing) Then QV28_Frame_LumaExteriorFrameExtensionAnswer = Q28_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
			If (Q29_Frame_LumaExtensionMaterial IsNot Nothing) Then QV29_Frame_LumaExtensionMaterialAnswer = Q29_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
			If (Q39_Frame_BaseJambDepth IsNot Nothing) Then QV39_Frame_BaseJambDepthAnswer = Q39_Frame_BaseJambDepth.CurrentAnswerBackendName
			If (Q44_Frame_SillType IsNot Nothing) Then QV44_Frame_SillTypeAnswer = Q44_Frame_SillType.CurrentAnswerBackendName
			If (Q45_Frame_SillFinish IsNot Nothing) Then QV45_Frame_SillFinishAnswer = Q45_Frame_SillFinish.CurrentAnswerBackendName
			If (Q68_Frame_TransomFrameMaterial IsNot Nothing) Then QV68_Frame_TransomFrameMaterialAnswer = Q68_Frame_TransomFrameMaterial.CurrentAnswerBackendName
		End Sub
		''' <summary>
		''' Same three-pass resolution as InitQuestions1, applied to the four questions of the Glass
		''' group: direct lookup, parent fallback per missing question, then answer copy.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitQuestions2()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If
			Me.Group3_Glass = oWindow.QuestionGroups("Glass")
			If Me.Group3_Glass IsNot Nothing Then
				Q4_Glass_GlazingMethod = Me.Group3_Glass.Questions("Glazing Method")
				Q9_Glass_ExteriorPanelGlassType = Me.Group3_Glass.Questions("Exterior Panel Glass Type")
				Q10_Glass_InteriorPanelGlassType = Me.Group3_Glass.Questions("Interior Panel Glass Type")
				Q36_Glass_GlassType = Me.Group3_Glass.Questions("Glass Type")
			End If
			' The fallback works per question, so if this window has a Glass group lacking only
			' Glass Type, just that question is taken from the parent while the other three stay
			' local.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim cpIgnore As WeltaRia.QuestionGroup = Nothing
				If Q4_Glass_GlazingMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", cpIgnore, Q4_Glass_GlazingMethod)
				End If
				If Q9_Glass_ExteriorPanelGlassType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", cpIgnore, Q9_Glass_ExteriorPanelGlassType)
				End If
				If Q10_Glass_InteriorPanelGlassType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", cpIgnore, Q10_Glass_InteriorPanelGlassType)
				End If
				If Q36_Glass_GlassType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", cpIgnore, Q36_Glass_GlassType)
				End If
			End If
			' The answer copy comes after the parent fallback so inherited glass questions are
			' read too; any still unresolved leaves its answer field unchanged.
			If (Q4_Glass_GlazingMethod IsNot Nothing) Then QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName
			If (Q9_Glass_ExteriorPanelGlassType IsNot Nothing) Then QV9_Glass_ExteriorPanelGlassTypeAnswer = Q9_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
			If (Q10_Glass_InteriorPanelGlassType IsNot Nothing) Then QV10_Glass_InteriorPanelGlassTypeAnswer = Q10_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
			If (Q36_Glass_GlassType IsNot Nothing) Then QV36_Glass_GlassTypeAnswer = Q36_Glass_GlassType.CurrentAnswerBackendName
		End Sub
		''' <summary>
		''' Same three-pass resolution for the Base Color group: direct lookup on this window,
		''' parent fallback for each missing question, then the answer copy.
		''' </summary>
		<JitInPKCaching()> _
		Private Sub InitQuestions3()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If
			Me.Group6_BaseColor = oWindow.QuestionGroups("Base Color")
			If Me.Group6_BaseColor IsNot Nothing Then
				Q7_BaseColor_ExteriorAluminumBaseColor = Me.Group6_BaseColor.Questions("Exterior Aluminum Base Color")
				Q8_BaseColor_InteriorAluminumBaseColor = Me.Group6_BaseColor.Questions("Interior Aluminum Base Color")
				' The group and one of its questions share the name Base Color; the first lookup
				' is against the window's groups, the second against this group's questions.
				Q41_BaseColor_BaseColor = Me.Group6_BaseColor.Questions("Base Color")
			End If
			' Each of the three questions is resolved independently, so a mix of local and parent
			' questions is possible within this group.
			If oWindow.ParentWindow IsNot Nothing Then
				Dim cpIgnore As WeltaRia.QuestionGroup = Nothing
				If Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", cpIgnore, Q7_BaseColor_ExteriorAluminumBaseColor)
				End If
				If Q8_BaseColor_InteriorAluminumBaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", cpIgnore, Q8_BaseColor_InteriorAluminumBaseColor)
				End If
				If Q41_BaseColor_BaseColor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", cpIgnore, Q41_BaseColor_BaseColor)
				End If
			End If
			' Runs after both lookups; fields for questions found on neither window keep their
			' previous value instead of being cleared.
			If (Q7_BaseColor_ExteriorAluminumBaseColor IsNot Nothing) Then QV7_BaseColor_ExteriorAluminumBaseColorAnswer = Q7_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			If (Q8_BaseColor_InteriorAluminumBaseColor IsNot Nothing) Then QV8_BaseColor_InteriorAluminumBaseColorAnswer = Q8_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
			If (Q41_BaseColor_BaseColor IsNot Nothing) Then QV41_BaseColor_BaseColorAnswer = Q41_BaseColor_BaseColor.CurrentAnswerBackendName
		End Sub
	End Class

End Class
