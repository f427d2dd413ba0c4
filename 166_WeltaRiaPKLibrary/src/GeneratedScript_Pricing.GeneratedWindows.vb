' Loads the current answers of a window's Frame and Door Panel questions into fields of the nested
' WindowInfo_PB8 class, so pricing logic can read them as plain values. Each of the two init
' methods works in the same three-step order. First it looks up a named question group on oWindow
' and pulls each question from it by display name. Then, for any question still Nothing, it asks
' oWindow.ParentWindow for it under the same group and question names. Last, it copies each found
' question's current value into its matching QV field: CurrentFloatValue for the three FreeNumeric
' questions and CurrentAnswerBackendName for every other one.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Private Class WindowInfo_PB8

#Region " Methods "

        ''' <summary>
        ''' Resolves the 26 Frame questions and snapshots their answers. The snapshot is taken once
        ''' per call, so the QV fields reflect the answers as they stood at that moment; later
        ''' changes to a question are not seen until this method runs again.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With no window there is nothing to look up. Returning here leaves every Frame Q and
            ' QV field with whatever value it already held, so a skipped call looks the same as
            ' one that found nothing.
            If oWindow Is Nothing Then Return

            ' The group is fetched by its display name, Frame. The parent fallback below uses the
            ' same literal as its group argument, so a rename must change both places together.
            Group2_Frame = oWindow.QuestionGroups.Item("Frame")
            ' Guards the case where the window has no Frame group. Inside this If the Q fields are
            ' only assigned, never cleared, so a question resolved by an earlier call stays in its
            ' field when the group is absent now.
            If Group2_Frame IsNot Nothing Then
                ' Each key is the question's exact display name as it appears in the group. If a
                ' key does not match, this pass does not supply the question, and it can only come
                ' from the parent window below.
                Q3_Frame_BaseJambDepth = Group2_Frame.Questions.Item("Base Jamb Depth")
                Q4_Frame_JambWidth = Group2_Frame.Questions.Item("Jamb Width")
                Q17_Frame_FrameThickness = Group2_Frame.Questions.Item("Frame Thickness")
                Q18_Frame_PrepGrooveFrameforBrick = Group2_Frame.Questions.Item("Prep/Groove Frame for Brick")
                Q19_Frame_PrepFrameforStormDoor = Group2_Frame.Questions.Item("Prep Frame for Storm Door")
                Q20_Frame_InteriorFrameMaterial = Group2_Frame.Questions.Item("Interior Frame Material")
                ' This is one of the three numeric questions in the group, with Q28 and Q31. It is
                ' read later through CurrentFloatValue rather than as an answer name.
                Q21_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group2_Frame.Questions.Item("Custom Interior Jamb Extension Width")
                Q22_Frame_BrickmouldorNailFin = Group2_Frame.Questions.Item("Brickmould or Nail Fin")
                Q23_Frame_PrepBrickmouldforStormDoor = Group2_Frame.Questions.Item("Prep Brickmould for Storm Door")
                Q24_Frame_PVCMultipurposemoulding = Group2_Frame.Questions.Item("PVC Multipurpose moulding")
                Q25_Frame_ExteriorFrameMaterial = Group2_Frame.Questions.Item("Exterior Frame Material")
                Q27_Frame_PolyflexStrip = Group2_Frame.Questions.Item("Polyflex Strip")
                Q28_Frame_CustomExteriorJambExtensionDepthFreeNumeric = Group2_Frame.Questions.Item("Custom Exterior Jamb Extension Depth")
                Q29_Frame_OtherJambExtensionWidth = Group2_Frame.Questions.Item("Other Jamb Extension Width")
                Q30_Frame_CustomExteriorJambExtensionWidth = Group2_Frame.Questions.Item("Custom Exterior Jamb Extension Width")
                Q31_Frame_CustomJambOverallWidthFreeNumeric = Group2_Frame.Questions.Item("Custom Jamb Overall Width")
                Q53_Frame_PrepFrametoreceivekeepers = Group2_Frame.Questions.Item("Prep Frame to receive keepers")
                ' The five sill questions, Q94 through Q98, are independent lookups. Finding Sill
                ' Type says nothing about whether Sill Depth or Handicapped Sill Depth exist on
                ' this window.
                Q94_Frame_SillType = Group2_Frame.Questions.Item("Sill Type")
                Q95_Frame_SillFinish = Group2_Frame.Questions.Item("Sill Finish")
                Q96_Frame_SillDepth = Group2_Frame.Questions.Item("Sill Depth")
                Q97_Frame_SillExtension = Group2_Frame.Questions.Item("Sill Extension")
                Q98_Frame_HandicappedSillDepth = Group2_Frame.Questions.Item("Handicapped Sill Depth")
                Q147_Frame_TransomFrameMaterial = Group2_Frame.Questions.Item("Transom Frame Material")
                Q151_Frame_ThermalBreakColor = Group2_Frame.Questions.Item("Thermal Break Color")
                Q155_Frame_BrickmouldInstallation = Group2_Frame.Questions.Item("Brickmould Installation")
                Q156_Frame_BrickmouldSize = Group2_Frame.Questions.Item("Brickmould Size")
            End If

            ' The fallback runs only when the window has a parent, and only for questions the
            ' window's own group did not supply. A local question therefore always takes
            ' precedence over a parent question with the same name.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One scratch variable is shared by every FindQuestion call in this block. It
                ' fills the group slot and is never read afterwards, so reusing it across calls
                ' has no effect on the results below.
                Dim temp_QuestionGroup As QuestionGroup = Nothing
                ' The group and question names repeat the literals from the local pass. The target
                ' field is passed as the last argument for FindQuestion to fill. The Is Nothing
                ' test keeps a local match from being replaced by the parent's.
                If Q3_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", temp_QuestionGroup, Q3_Frame_BaseJambDepth)
                If Q4_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", temp_QuestionGroup, Q4_Frame_JambWidth)
                If Q17_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", temp_QuestionGroup, Q17_Frame_FrameThickness)
                If Q18_Frame_PrepGrooveFrameforBrick Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep/Groove Frame for Brick", temp_QuestionGroup, Q18_Frame_PrepGrooveFrameforBrick)
                If Q19_Frame_PrepFrameforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame for Storm Door", temp_QuestionGroup, Q19_Frame_PrepFrameforStormDoor)
                If Q20_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", temp_QuestionGroup, Q20_Frame_InteriorFrameMaterial)
                If Q21_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", temp_QuestionGroup, Q21_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                If Q22_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", temp_QuestionGroup, Q22_Frame_BrickmouldorNailFin)
                If Q23_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", temp_QuestionGroup, Q23_Frame_PrepBrickmouldforStormDoor)
                If Q24_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", temp_QuestionGroup, Q24_Frame_PVCMultipurposemoulding)
                If Q25_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", temp_QuestionGroup, Q25_Frame_ExteriorFrameMaterial)
                If Q27_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", temp_QuestionGroup, Q27_Frame_PolyflexStrip)
                ' A fallback line exists for every local lookup, so adding a Frame question means
                ' adding it in three places: the local pass, here, and the copy phase.
                If Q28_Frame_CustomExteriorJambExtensionDepthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Depth", temp_QuestionGroup, Q28_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
                If Q29_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", temp_QuestionGroup, Q29_Frame_OtherJambExtensionWidth)
                If Q30_Frame_CustomExteriorJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", temp_QuestionGroup, Q30_Frame_CustomExteriorJambExtensionWidth)
                If Q31_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", temp_QuestionGroup, Q31_Frame_CustomJambOverallWidthFreeNumeric)
                If Q53_Frame_PrepFrametoreceivekeepers Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame to receive keepers", temp_QuestionGroup, Q53_Frame_PrepFrametoreceivekeepers)
                ' For example, suppose the window's Frame group lacks Sill Type but the parent's
                ' has it. Q94 is still Nothing after the local pass, FindQuestion fills it here,
                ' and the copy phase then sets QV94 from the parent's current answer.
                If Q94_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", temp_QuestionGroup, Q94_Frame_SillType)
                If Q95_Frame_SillFinish Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", temp_QuestionGroup, Q95_Frame_SillFinish)
                If Q96_Frame_SillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", temp_QuestionGroup, Q96_Frame_SillDepth)
                If Q97_Frame_SillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", temp_QuestionGroup, Q97_Frame_SillExtension)
                If Q98_Frame_HandicappedSillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Handicapped Sill Depth", temp_QuestionGroup, Q98_Frame_HandicappedSillDepth)
                If Q147_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", temp_QuestionGroup, Q147_Frame_TransomFrameMaterial)
                If Q151_Frame_ThermalBreakColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Thermal Break Color", temp_QuestionGroup, Q151_Frame_ThermalBreakColor)
                If Q155_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", temp_QuestionGroup, Q155_Frame_BrickmouldInstallation)
                If Q156_Frame_BrickmouldSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Size", temp_QuestionGroup, Q156_Frame_BrickmouldSize)
            End If

            ' The copy phase must come after both lookups, so that questions found only through
            ' the parent window also yield answers. A question found nowhere leaves its QV field
            ' untouched rather than reset.
            If Q3_Frame_BaseJambDepth IsNot Nothing Then
                ' The stored value is the backend name the question reports for its current
                ' answer. Any code comparing against QV3 has to use that form of the answer.
                QV3_Frame_BaseJambDepthAnswer = Q3_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If

            If Q4_Frame_JambWidth IsNot Nothing Then
                QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            End If

            If Q17_Frame_FrameThickness IsNot Nothing Then
                QV17_Frame_FrameThicknessAnswer = Q17_Frame_FrameThickness.CurrentAnswerBackendName
            End If

            If Q18_Frame_PrepGrooveFrameforBrick IsNot Nothing Then
                QV18_Frame_PrepGrooveFrameforBrickAnswer = Q18_Frame_PrepGrooveFrameforBrick.CurrentAnswerBackendName
            End If

            If Q19_Frame_PrepFrameforStormDoor IsNot Nothing Then
                QV19_Frame_PrepFrameforStormDoorAnswer = Q19_Frame_PrepFrameforStormDoor.CurrentAnswerBackendName
            End If

            If Q20_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV20_Frame_InteriorFrameMaterialAnswer = Q20_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

            If Q21_Frame_CustomInteriorJambExtensionWidthFreeNumeric IsNot Nothing Then
                ' Numeric questions expose CurrentFloatValue. For example, a custom interior
                ' extension width entered as 2.5 lands here as 2.5, ready for arithmetic without
                ' parsing.
                QV21_Frame_CustomInteriorJambExtensionWidthFloatValue = Q21_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If

            If Q22_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV22_Frame_BrickmouldorNailFinAnswer = Q22_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

            If Q23_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then
                QV23_Frame_PrepBrickmouldforStormDoorAnswer = Q23_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
            End If

            If Q24_Frame_PVCMultipurposemoulding IsNot Nothing Then
                QV24_Frame_PVCMultipurposemouldingAnswer = Q24_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If

            If Q25_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV25_Frame_ExteriorFrameMaterialAnswer = Q25_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If

            If Q27_Frame_PolyflexStrip IsNot Nothing Then
                QV27_Frame_PolyflexStripAnswer = Q27_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If

            If Q28_Frame_CustomExteriorJambExtensionDepthFreeNumeric IsNot Nothing Then
                ' Read as a float like Q21, so QV28 holds a number rather than an answer name.
                QV28_Frame_CustomExteriorJambExtensionDepthFloatValue = Q28_Frame_CustomExteriorJambExtensionDepthFreeNumeric.CurrentFloatValue
            End If

            If Q29_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV29_Frame_OtherJambExtensionWidthAnswer = Q29_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If

            ' Unlike Q28 and Q31 on either side of it, this custom width question is read through
            ' CurrentAnswerBackendName. QV30 therefore holds an answer name, and code using it
            ' must treat it as text.
            If Q30_Frame_CustomExteriorJambExtensionWidth IsNot Nothing Then
                QV30_Frame_CustomExteriorJambExtensionWidthAnswer = Q30_Frame_CustomExteriorJambExtensionWidth.CurrentAnswerBackendName
            End If

            If Q31_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then
                ' Overall jamb width is the third and last float read in this method.
                QV31_Frame_CustomJambOverallWidthFloatValue = Q31_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If

            If Q53_Frame_PrepFrametoreceivekeepers IsNot Nothing Then
                QV53_Frame_PrepFrametoreceivekeepersAnswer = Q53_Frame_PrepFrametoreceivekeepers.CurrentAnswerBackendName
            End If

            ' The sill answers copied from here to Q98 come from whichever window supplied each
            ' question, local or parent. Two adjacent QV fields can therefore come from different
            ' windows.
            If Q94_Frame_SillType IsNot Nothing Then
                QV94_Frame_SillTypeAnswer = Q94_Frame_SillType.CurrentAnswerBackendName
            End If

            If Q95_Frame_SillFinish IsNot Nothing Then
                QV95_Frame_SillFinishAnswer = Q95_Frame_SillFinish.CurrentAnswerBackendName
            End If

            If Q96_Frame_SillDepth IsNot Nothing Then
                QV96_Frame_SillDepthAnswer = Q96_Frame_SillDepth.CurrentAnswerBackendName
            End If

            If Q97_Frame_SillExtension IsNot Nothing Then
                QV97_Frame_SillExtensionAnswer = Q97_Frame_SillExtension.CurrentAnswerBackendName
            End If

            If Q98_Frame_HandicappedSillDepth IsNot Nothing Then
                QV98_Frame_HandicappedSillDepthAnswer = Q98_Frame_HandicappedSillDepth.CurrentAnswerBackendName
            End If

            If Q147_Frame_TransomFrameMaterial IsNot Nothing Then
                QV147_Frame_TransomFrameMaterialAnswer = Q147_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If

            If Q151_Frame_ThermalBreakColor IsNot Nothing Then
                QV151_Frame_ThermalBreakColorAnswer = Q151_Frame_ThermalBreakColor.CurrentAnswerBackendName
            End If

            If Q155_Frame_BrickmouldInstallation IsNot Nothing Then
                QV155_Frame_BrickmouldInstallationAnswer = Q155_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            End If

            ' This is the last Frame copy. When the method ends, every Frame question that was
            ' resolved has a fresh QV value, and every unresolved one keeps its previous value.
            If Q156_Frame_BrickmouldSize IsNot Nothing Then
                QV156_Frame_BrickmouldSizeAnswer = Q156_Frame_BrickmouldSize.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Does for the 22 Door Panel questions what InitQuestions1 does for the Frame group: local
        ''' lookup, parent fallback for misses, then the answer copy. The two methods assign
        ''' disjoint sets of fields and only read oWindow, so either may run first.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' Same early exit as InitQuestions1. All Door Panel fields keep their prior values
            ' when no window is set.
            If oWindow Is Nothing Then Return

            ' Group6_DoorPanel is reassigned on every call, even when the lookup finds nothing.
            ' The Q fields inside the If below are assigned only when the group exists.
            Group6_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group6_DoorPanel IsNot Nothing Then
                Q7_DoorPanel_CustomSlabMadeToOrder = Group6_DoorPanel.Questions.Item("Custom Slab Made To Order")
                Q32_DoorPanel_SteelSlabStyle = Group6_DoorPanel.Questions.Item("Steel Slab Style")
                ' The doubled quote is Visual Basic's escape for a single quote character, so the
                ' key looked up is Edge Cap and 18, then one quote mark, then lock block. The
                ' fallback below uses the identically escaped literal.
                Q34_DoorPanel_EdgeCapand18lockblock = Group6_DoorPanel.Questions.Item("Edge Cap and 18"" lock block")
                Q90_DoorPanel_DecorativeShelf = Group6_DoorPanel.Questions.Item("Decorative Shelf")
                Q108_DoorPanel_DoorGlassFamily = Group6_DoorPanel.Questions.Item("Door Glass Family")
                Q116_DoorPanel_CamingOptions = Group6_DoorPanel.Questions.Item("Caming Options")
                ' The glazing and glass questions here are each looked up on their own. One
                ' present does not imply the others are present on this window.
                Q117_DoorPanel_StandardGlazingMethod = Group6_DoorPanel.Questions.Item("Standard Glazing Method")
                Q118_DoorPanel_GlassSize = Group6_DoorPanel.Questions.Item("Glass Size")
                Q119_DoorPanel_StandardGlazingType = Group6_DoorPanel.Questions.Item("Standard Glazing Type")
                Q120_DoorPanel_EnergeticGlass = Group6_DoorPanel.Questions.Item("Energetic Glass")
                Q123_DoorPanel_GlassMoulding = Group6_DoorPanel.Questions.Item("Glass Moulding")
                Q125_DoorPanel_CustomGlassCutOutLocation = Group6_DoorPanel.Questions.Item("Custom Glass Cut-Out Location")
                Q127_DoorPanel_GlassQuantity = Group6_DoorPanel.Questions.Item("Glass Quantity")
                Q133_DoorPanel_FiberglassSlabTexture = Group6_DoorPanel.Questions.Item("Fiberglass Slab Texture")
                Q134_DoorPanel_DynastieMouldingInstallation = Group6_DoorPanel.Questions.Item("Dynastie Moulding Installation")
                Q135_DoorPanel_ExecutivePanel = Group6_DoorPanel.Questions.Item("Executive Panel")
                Q138_DoorPanel_PrestigeMouldingStyle = Group6_DoorPanel.Questions.Item("Prestige Moulding Style")
                Q140_DoorPanel_PrestigeMouldingInstallation = Group6_DoorPanel.Questions.Item("Prestige Moulding Installation")
                Q142_DoorPanel_FiberglassSlabStyle = Group6_DoorPanel.Questions.Item("Fiberglass Slab Style")
                Q143_DoorPanel_FiberglassSlabManufacturer = Group6_DoorPanel.Questions.Item("Fiberglass Slab Manufacturer")
                ' This key is written without a space, unlike the other names. It is used exactly
                ' as written both here and in the fallback, so any rename must keep both copies
                ' identical.
                Q144_DoorPanel_ReinforcementBar = Group6_DoorPanel.Questions.Item("ReinforcementBar")
                Q148_DoorPanel_StandardGlassStrength = Group6_DoorPanel.Questions.Item("Standard Glass Strength")
            End If

            ' As in InitQuestions1, only the questions still unresolved are sought in the parent
            ' window, under the Door Panel group name.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch group slot shared by all 22 calls. Its value is discarded.
                Dim temp_QuestionGroup As QuestionGroup = Nothing
                If Q7_DoorPanel_CustomSlabMadeToOrder Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", temp_QuestionGroup, Q7_DoorPanel_CustomSlabMadeToOrder)
                If Q32_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", temp_QuestionGroup, Q32_DoorPanel_SteelSlabStyle)
                ' The fallback reuses the escaped 18-inch literal from the local pass. Editing one
                ' copy without the other makes the two lookups diverge.
                If Q34_DoorPanel_EdgeCapand18lockblock Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", temp_QuestionGroup, Q34_DoorPanel_EdgeCapand18lockblock)
                If Q90_DoorPanel_DecorativeShelf Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Decorative Shelf", temp_QuestionGroup, Q90_DoorPanel_DecorativeShelf)
                If Q108_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", temp_QuestionGroup, Q108_DoorPanel_DoorGlassFamily)
                If Q116_DoorPanel_CamingOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Caming Options", temp_QuestionGroup, Q116_DoorPanel_CamingOptions)
                If Q117_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", temp_QuestionGroup, Q117_DoorPanel_StandardGlazingMethod)
                If Q118_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", temp_QuestionGroup, Q118_DoorPanel_GlassSize)
                If Q119_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", temp_QuestionGroup, Q119_DoorPanel_StandardGlazingType)
                If Q120_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", temp_QuestionGroup, Q120_DoorPanel_EnergeticGlass)
                If Q123_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", temp_QuestionGroup, Q123_DoorPanel_GlassMoulding)
                If Q125_DoorPanel_CustomGlassCutOutLocation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Glass Cut-Out Location", temp_QuestionGroup, Q125_DoorPanel_CustomGlassCutOutLocation)
                If Q127_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", temp_QuestionGroup, Q127_DoorPanel_GlassQuantity)
                If Q133_DoorPanel_FiberglassSlabTexture Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Texture", temp_QuestionGroup, Q133_DoorPanel_FiberglassSlabTexture)
                If Q134_DoorPanel_DynastieMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Dynastie Moulding Installation", temp_QuestionGroup, Q134_DoorPanel_DynastieMouldingInstallation)
                If Q135_DoorPanel_ExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", temp_QuestionGroup, Q135_DoorPanel_ExecutivePanel)
                If Q138_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", temp_QuestionGroup, Q138_DoorPanel_PrestigeMouldingStyle)
                If Q140_DoorPanel_PrestigeMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Installation", temp_QuestionGroup, Q140_DoorPanel_PrestigeMouldingInstallation)
                If Q142_DoorPanel_FiberglassSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Style", temp_QuestionGroup, Q142_DoorPanel_FiberglassSlabStyle)
                If Q143_DoorPanel_FiberglassSlabManufacturer Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Manufacturer", temp_QuestionGroup, Q143_DoorPanel_FiberglassSlabManufacturer)
                If Q144_DoorPanel_ReinforcementBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "ReinforcementBar", temp_QuestionGroup, Q144_DoorPanel_ReinforcementBar)
                If Q148_DoorPanel_StandardGlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", temp_QuestionGroup, Q148_DoorPanel_StandardGlassStrength)
            End If


            ' No Door Panel question is read as a float. All 22 QV fields in this method hold
            ' backend answer names, including the ones for quantity and size.
            If Q7_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
                QV7_DoorPanel_CustomSlabMadeToOrderAnswer = Q7_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            End If

            If Q32_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV32_DoorPanel_SteelSlabStyleAnswer = Q32_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

            If Q34_DoorPanel_EdgeCapand18lockblock IsNot Nothing Then
                QV34_DoorPanel_EdgeCapand18lockblockAnswer = Q34_DoorPanel_EdgeCapand18lockblock.CurrentAnswerBackendName
            End If

            If Q90_DoorPanel_DecorativeShelf IsNot Nothing Then
                QV90_DoorPanel_DecorativeShelfAnswer = Q90_DoorPanel_DecorativeShelf.CurrentAnswerBackendName
            End If

            If Q108_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV108_DoorPanel_DoorGlassFamilyAnswer = Q108_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If

            If Q116_DoorPanel_CamingOptions IsNot Nothing Then
                QV116_DoorPanel_CamingOptionsAnswer = Q116_DoorPanel_CamingOptions.CurrentAnswerBackendName
            End If

            If Q117_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV117_DoorPanel_StandardGlazingMethodAnswer = Q117_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If

            If Q118_DoorPanel_GlassSize IsNot Nothing Then
                QV118_DoorPanel_GlassSizeAnswer = Q118_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If

            If Q119_DoorPanel_StandardGlazingType IsNot Nothing Then
                QV119_DoorPanel_StandardGlazingTypeAnswer = Q119_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If

            If Q120_DoorPanel_EnergeticGlass IsNot Nothing Then
                QV120_DoorPanel_EnergeticGlassAnswer = Q120_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If

            If Q123_DoorPanel_GlassMoulding IsNot Nothing Then
                QV123_DoorPanel_GlassMouldingAnswer = Q123_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If

            If Q125_DoorPanel_CustomGlassCutOutLocation IsNot Nothing Then
                QV125_DoorPanel_CustomGlassCutOutLocationAnswer = Q125_DoorPanel_CustomGlassCutOutLocation.CurrentAnswerBackendName
            End If

            ' Glass Quantity is stored as an answer name, not a number. Arithmetic on it needs an
            ' explicit conversion by whatever code reads QV127.
            If Q127_DoorPanel_GlassQuantity IsNot Nothing Then
                QV127_DoorPanel_GlassQuantityAnswer = Q127_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If

            If Q133_DoorPanel_FiberglassSlabTexture IsNot Nothing Then
                QV133_DoorPanel_FiberglassSlabTextureAnswer = Q133_DoorPanel_FiberglassSlabTexture.CurrentAnswerBackendName
            End If

            If Q134_DoorPanel_DynastieMouldingInstallation IsNot Nothing Then
                QV134_DoorPanel_DynastieMouldingInstallationAnswer = Q134_DoorPanel_DynastieMouldingInstallation.CurrentAnswerBackendName
            End If

            If Q135_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV135_DoorPanel_ExecutivePanelAnswer = Q135_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If

            If Q138_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                QV138_DoorPanel_PrestigeMouldingStyleAnswer = Q138_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If

            If Q140_DoorPanel_PrestigeMouldingInstallation IsNot Nothing Then
                QV140_DoorPanel_PrestigeMouldingInstallationAnswer = Q140_DoorPanel_PrestigeMouldingInstallation.CurrentAnswerBackendName
            End If

            If Q142_DoorPanel_FiberglassSlabStyle IsNot Nothing Then
                QV142_DoorPanel_FiberglassSlabStyleAnswer = Q142_DoorPanel_FiberglassSlabStyle.CurrentAnswerBackendName
            End If

            If Q143_DoorPanel_FiberglassSlabManufacturer IsNot Nothing Then
                QV143_DoorPanel_FiberglassSlabManufacturerAnswer = Q143_DoorPanel_FiberglassSlabManufacturer.CurrentAnswerBackendName
            End If

            If Q144_DoorPanel_ReinforcementBar IsNot Nothing Then
                QV144_DoorPanel_ReinforcementBarAnswer = Q144_DoorPanel_ReinforcementBar.CurrentAnswerBackendName
            End If

            ' This is the last copy. A question found neither locally nor in the parent leaves
            ' QV148 at its earlier value, which any code that reads it must allow for.
            If Q148_DoorPanel_StandardGlassStrength IsNot Nothing Then
                QV148_DoorPanel_StandardGlassStrengthAnswer = Q148_DoorPanel_StandardGlassStrength.CurrentAnswerBackendName
            End If

        End Sub

#End Region

    End Class

End Class
