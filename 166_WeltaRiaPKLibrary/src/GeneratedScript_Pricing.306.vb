' Binds the pricing script's cached question fields for one window to the live questionnaire, in
' two batches: the "Unit Type" group and the "Frame" group. Each batch works on the shared Q and
' QV fields of WindowInfo_PB1 in three stages. First it resolves each question by name in the
' window's own group, then it asks the parent window for any question still unresolved, and last
' it copies the current answer of every resolved question into its QV field. No field is cleared
' beforehand, so a field that is not resolved on a call keeps what it held before.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Friend Class WindowInfo_PB1

        ''' <summary>
        ''' Fills the Q fields for the "Unit Type" group and then caches their answers in the
        ''' matching QV fields. The three stages run in a fixed order. The answers are read only
        ''' after the parent lookup, so a question found through the parent window is cached just
        ''' like one found locally. The method is private, so whatever runs it must supply oWindow
        ''' first. With no window it changes nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions3()
            ' Returning here leaves every Unit Type Q and QV field exactly as it was, including
            ' values from a previous window if this object was bound before.
            If oWindow Is Nothing Then Exit Sub
            ' The group is looked up by its display name, so the string must match the
            ' questionnaire exactly. Group8_UnitType is overwritten on each call, even when the
            ' lookup yields Nothing.
            Group8_UnitType = oWindow.QuestionGroups("Unit Type")
            ' When the window has no such group, this whole block is skipped and the Q fields are
            ' not reset. The parent fallback below then fills only those that are still Nothing. A
            ' field that kept an old reference stays as it was.
            If Not Group8_UnitType Is Nothing Then
                ' Each question is taken by its display name from the group's Questions
                ' collection. The null checks that follow handle any that come back Nothing.
                Q9_UnitType_OperationVenting = Group8_UnitType.Questions("Operation / Venting")
                Q11_UnitType_DirectSetSideliteOptions = Group8_UnitType.Questions("Direct Set Sidelite Options")
                Q12_UnitType_ConfigurationOperationVenting = Group8_UnitType.Questions("Configuration Operation / Venting")
                Q23_UnitType_SwingOrientation = Group8_UnitType.Questions("Swing Orientation")
                Q76_UnitType_FireRatedDoor = Group8_UnitType.Questions("Fire Rated Door")
                Q78_UnitType_SlabMaterial = Group8_UnitType.Questions("Slab Material")
                Q120_UnitType_MullingConstructionMethod = Group8_UnitType.Questions("Mulling Construction Method")
                Q125_UnitType_CommodityDoor = Group8_UnitType.Questions("Commodity Door")
                Q136_UnitType_FiberglassDoorManufacturer = Group8_UnitType.Questions("Fiberglass Door Manufacturer")
                Q139_UnitType_MastergrainFrame = Group8_UnitType.Questions("Mastergrain Frame")
                Q153_UnitType_AssembledSidelite = Group8_UnitType.Questions("Assembled Sidelite")
                ' The question shares its name with the group it sits in. The lookup key is just
                ' the question name within this group, so the two do not clash.
                Q156_UnitType_UnitType = Group8_UnitType.Questions("Unit Type")
                Q160_UnitType_FiberglassDoorTexture = Group8_UnitType.Questions("Fiberglass Door Texture")
                Q164_UnitType_TemplateRequired = Group8_UnitType.Questions("Template Required")
            End If
            ' This fallback exists for windows whose own group is missing or lacks some questions.
            ' It is reached even when the local group was found, and it acts per question only on
            ' fields still Nothing. A question present locally is never replaced by the parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch slot handed to every FindQuestion call as the group argument. Its value
                ' is not read afterwards in this method, so it can be reused across all the
                ' lookups.
                Dim tempQG As QuestionGroup = Nothing
                If Q9_UnitType_OperationVenting Is Nothing Then
                    ' The parent is searched by group name and question name together, and the Q
                    ' field itself is the last argument. Only the immediate ParentWindow is
                    ' consulted here. Whether it searches further is up to FindQuestion.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", tempQG, Q9_UnitType_OperationVenting)
                End If
                If Q11_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", tempQG, Q11_UnitType_DirectSetSideliteOptions)
                End If
                If Q12_UnitType_ConfigurationOperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", tempQG, Q12_UnitType_ConfigurationOperationVenting)
                End If
                If Q23_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tempQG, Q23_UnitType_SwingOrientation)
                End If
                If Q76_UnitType_FireRatedDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Fire Rated Door", tempQG, Q76_UnitType_FireRatedDoor)
                End If
                If Q78_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", tempQG, Q78_UnitType_SlabMaterial)
                End If
                If Q120_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tempQG, Q120_UnitType_MullingConstructionMethod)
                End If
                If Q125_UnitType_CommodityDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", tempQG, Q125_UnitType_CommodityDoor)
                End If
                If Q136_UnitType_FiberglassDoorManufacturer Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", tempQG, Q136_UnitType_FiberglassDoorManufacturer)
                End If
                If Q139_UnitType_MastergrainFrame Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", tempQG, Q139_UnitType_MastergrainFrame)
                End If
                If Q153_UnitType_AssembledSidelite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembled Sidelite", tempQG, Q153_UnitType_AssembledSidelite)
                End If
                If Q156_UnitType_UnitType Is Nothing Then
                    ' Same group name and question name as the group itself, mirroring the local
                    ' lookup above.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tempQG, Q156_UnitType_UnitType)
                End If
                If Q160_UnitType_FiberglassDoorTexture Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", tempQG, Q160_UnitType_FiberglassDoorTexture)
                End If
                If Q164_UnitType_TemplateRequired Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", tempQG, Q164_UnitType_TemplateRequired)
                End If
            End If
            ' Answer caching starts only after both lookup stages. Each QV field takes the backend
            ' name of the current answer rather than its display text. A question that stayed
            ' Nothing leaves its QV field untouched, so that field keeps its prior or default
            ' value instead of becoming empty.
            If Not Q9_UnitType_OperationVenting Is Nothing Then
                QV9_UnitType_OperationVentingAnswer = Q9_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
            If Not Q11_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV11_UnitType_DirectSetSideliteOptionsAnswer = Q11_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Not Q12_UnitType_ConfigurationOperationVenting Is Nothing Then
                QV12_UnitType_ConfigurationOperationVentingAnswer = Q12_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
            End If
            If Not Q23_UnitType_SwingOrientation Is Nothing Then
                QV23_UnitType_SwingOrientationAnswer = Q23_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
            If Not Q76_UnitType_FireRatedDoor Is Nothing Then
                QV76_UnitType_FireRatedDoorAnswer = Q76_UnitType_FireRatedDoor.CurrentAnswerBackendName
            End If
            If Not Q78_UnitType_SlabMaterial Is Nothing Then
                QV78_UnitType_SlabMaterialAnswer = Q78_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q120_UnitType_MullingConstructionMethod Is Nothing Then
                QV120_UnitType_MullingConstructionMethodAnswer = Q120_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If Not Q125_UnitType_CommodityDoor Is Nothing Then
                QV125_UnitType_CommodityDoorAnswer = Q125_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
            If Not Q136_UnitType_FiberglassDoorManufacturer Is Nothing Then
                QV136_UnitType_FiberglassDoorManufacturerAnswer = Q136_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
            End If
            If Not Q139_UnitType_MastergrainFrame Is Nothing Then
                QV139_UnitType_MastergrainFrameAnswer = Q139_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
            If Not Q153_UnitType_AssembledSidelite Is Nothing Then
                QV153_UnitType_AssembledSideliteAnswer = Q153_UnitType_AssembledSidelite.CurrentAnswerBackendName
            End If
            ' The Unit Type answer is cached like the others. Nothing here reads one QV field to
            ' decide another, so the order of these blocks does not affect the results.
            If Not Q156_UnitType_UnitType Is Nothing Then
                QV156_UnitType_UnitTypeAnswer = Q156_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Q160_UnitType_FiberglassDoorTexture Is Nothing Then
                QV160_UnitType_FiberglassDoorTextureAnswer = Q160_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
            End If
            ' The last Unit Type answer. Once this runs, every resolved question in the group has
            ' its backend name stored, and the pricing code can read the QV fields without
            ' touching the question objects.
            If Not Q164_UnitType_TemplateRequired Is Nothing Then
                QV164_UnitType_TemplateRequiredAnswer = Q164_UnitType_TemplateRequired.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Does the same three-stage binding for the "Frame" group, which mixes choice questions
        ''' and free numeric ones. Choice answers are stored as backend names. The three questions
        ''' named in the FreeNumeric fields are stored through CurrentFloatValue into FloatValue
        ''' fields. It does not depend on InitQuestions3 having run, because the two methods touch
        ''' separate fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions4()
            ' No window means no Frame field is touched, matching InitQuestions3's early exit.
            If oWindow Is Nothing Then Exit Sub
            ' Replaced on every call with whatever the window holds under "Frame", possibly
            ' Nothing.
            Group13_Frame = oWindow.QuestionGroups("Frame")
            ' The local lookups run only when the window has its own Frame group. Otherwise every
            ' Frame question must come from the parent fallback, or it keeps an earlier value.
            If Not Group13_Frame Is Nothing Then
                Q14_Frame_FrameThickness = Group13_Frame.Questions("Frame Thickness")
                Q15_Frame_PrepGrooveFrameforBrick = Group13_Frame.Questions("Prep/Groove Frame for Brick")
                Q16_Frame_PrepFrameforStormDoor = Group13_Frame.Questions("Prep Frame for Storm Door")
                Q17_Frame_JambWidth = Group13_Frame.Questions("Jamb Width")
                Q18_Frame_InteriorFrameMaterial = Group13_Frame.Questions("Interior Frame Material")
                ' Looked up the same way as the choice questions. Only the stored value differs
                ' later, since this field is read for a number and not a backend name.
                Q19_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group13_Frame.Questions("Custom Interior Jamb Extension Width")
                Q20_Frame_BrickmouldorNailFin = Group13_Frame.Questions("Brickmould or Nail Fin")
                Q21_Frame_PrepBrickmouldforStormDoor = Group13_Frame.Questions("Prep Brickmould for Storm Door")
                Q22_Frame_PVCMultipurposemoulding = Group13_Frame.Questions("PVC Multipurpose moulding")
                Q24_Frame_PolyflexStrip = Group13_Frame.Questions("Polyflex Strip")
                Q25_Frame_ExteriorFrameMaterial = Group13_Frame.Questions("Exterior Frame Material")
                Q26_Frame_CustomExteriorJambExtensionDepthFreeNumeric = Group13_Frame.Questions("Custom Exterior Jamb Extension Depth")
                Q27_Frame_CustomJambOverallWidthFreeNumeric = Group13_Frame.Questions("Custom Jamb Overall Width")
                Q28_Frame_CustomExteriorJambExtensionWidth = Group13_Frame.Questions("Custom Exterior Jamb Extension Width")
                Q29_Frame_OtherJambExtensionWidth = Group13_Frame.Questions("Other Jamb Extension Width")
                Q30_Frame_SillDepth = Group13_Frame.Questions("Sill Depth")
                Q31_Frame_SillFinish = Group13_Frame.Questions("Sill Finish")
                Q32_Frame_BaseJambDepth = Group13_Frame.Questions("Base Jamb Depth")
                Q33_Frame_SillType = Group13_Frame.Questions("Sill Type")
                Q34_Frame_SillExtension = Group13_Frame.Questions("Sill Extension")
                ' Uses the same question name, "Base Jamb Depth", as Q32 above, so both fields are
                ' taken from that one entry in the group. Q32's value is cached as a backend name
                ' and Q68's as a float value, so the entry feeds two QV fields of different kinds.
                Q68_Frame_BaseJambDepthFreeNumeric = Group13_Frame.Questions("Base Jamb Depth")
                Q98_Frame_PrepFrametoreceivekeepers = Group13_Frame.Questions("Prep Frame to receive keepers")
                Q154_Frame_TransomFrameMaterial = Group13_Frame.Questions("Transom Frame Material")
                Q157_Frame_BrickmouldInstallation = Group13_Frame.Questions("Brickmould Installation")
                Q158_Frame_BrickmouldSize = Group13_Frame.Questions("Brickmould Size")
                Q159_Frame_ThermalBreakColor = Group13_Frame.Questions("Thermal Break Color")
            End If
            ' Parent fallback for Frame questions. It follows the same per-field rule as the Unit
            ' Type batch: only fields still Nothing are looked up, each by "Frame" plus the
            ' question's name.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch group slot shared by all the lookups below. Nothing in this method reads
                ' it afterwards.
                Dim tempQG As QuestionGroup = Nothing
                If Q14_Frame_FrameThickness Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", tempQG, Q14_Frame_FrameThickness)
                End If
                If Q15_Frame_PrepGrooveFrameforBrick Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Prep/Groove Frame for Brick", tempQG, Q15_Frame_PrepGrooveFrameforBrick)
                End If
                If Q16_Frame_PrepFrameforStormDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame for Storm Door", tempQG, Q16_Frame_PrepFrameforStormDoor)
                End If
                If Q17_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tempQG, Q17_Frame_JambWidth)
                End If
                If Q18_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tempQG, Q18_Frame_InteriorFrameMaterial)
                End If
                If Q19_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                    ' Even a numeric question is found by name alone, so the parent's entry must
                    ' carry the same group and question names as the local one.
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", tempQG, Q19_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                End If
                If Q20_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tempQG, Q20_Frame_BrickmouldorNailFin)
                End If
                If Q21_Frame_PrepBrickmouldforStormDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", tempQG, Q21_Frame_PrepBrickmouldforStormDoor)
                End If
                If Q22_Frame_PVCMultipurposemoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", tempQG, Q22_Frame_PVCMultipurposemoulding)
                End If
                If Q24_Frame_PolyflexStrip Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", tempQG, Q24_Frame_PolyflexStrip)
                End If
                If Q25_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", tempQG, Q25_Frame_ExteriorFrameMaterial)
                End If
                If Q26_Frame_CustomExteriorJambExtensionDepthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Depth", tempQG, Q26_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
                End If
                If Q27_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", tempQG, Q27_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If Q28_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", tempQG, Q28_Frame_CustomExteriorJambExtensionWidth)
                End If
                If Q29_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", tempQG, Q29_Frame_OtherJambExtensionWidth)
                End If
                If Q30_Frame_SillDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", tempQG, Q30_Frame_SillDepth)
                End If
                If Q31_Frame_SillFinish Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", tempQG, Q31_Frame_SillFinish)
                End If
                If Q32_Frame_BaseJambDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", tempQG, Q32_Frame_BaseJambDepth)
                End If
                If Q33_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tempQG, Q33_Frame_SillType)
                End If
                If Q34_Frame_SillExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", tempQG, Q34_Frame_SillExtension)
                End If
                If Q68_Frame_BaseJambDepthFreeNumeric Is Nothing Then
                    ' The same parent lookup as for Q32. If Q32 and Q68 were both Nothing, they
                    ' are filled from one parent entry found under one name.
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", tempQG, Q68_Frame_BaseJambDepthFreeNumeric)
                End If
                If Q98_Frame_PrepFrametoreceivekeepers Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame to receive keepers", tempQG, Q98_Frame_PrepFrametoreceivekeepers)
                End If
                If Q154_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", tempQG, Q154_Frame_TransomFrameMaterial)
                End If
                If Q157_Frame_BrickmouldInstallation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", tempQG, Q157_Frame_BrickmouldInstallation)
                End If
                If Q158_Frame_BrickmouldSize Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Size", tempQG, Q158_Frame_BrickmouldSize)
                End If
                If Q159_Frame_ThermalBreakColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Thermal Break Color", tempQG, Q159_Frame_ThermalBreakColor)
                End If
            End If
            ' Caching stage for the Frame answers. Each block reads from a question only after
            ' checking it is not Nothing, so a missing question leaves its QV field as it was and
            ' does not fault.
            If Not Q14_Frame_FrameThickness Is Nothing Then
                QV14_Frame_FrameThicknessAnswer = Q14_Frame_FrameThickness.CurrentAnswerBackendName
            End If
            If Not Q15_Frame_PrepGrooveFrameforBrick Is Nothing Then
                QV15_Frame_PrepGrooveFrameforBrickAnswer = Q15_Frame_PrepGrooveFrameforBrick.CurrentAnswerBackendName
            End If
            If Not Q16_Frame_PrepFrameforStormDoor Is Nothing Then
                QV16_Frame_PrepFrameforStormDoorAnswer = Q16_Frame_PrepFrameforStormDoor.CurrentAnswerBackendName
            End If
            If Not Q17_Frame_JambWidth Is Nothing Then
                QV17_Frame_JambWidthAnswer = Q17_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q18_Frame_InteriorFrameMaterial Is Nothing Then
                QV18_Frame_InteriorFrameMaterialAnswer = Q18_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q19_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                ' For free numeric questions the entered number is cached through
                ' CurrentFloatValue. For example, a width of 2.5 entered for this question lands
                ' in QV19 as 2.5, while the choice questions around it store backend names.
                QV19_Frame_CustomInteriorJambExtensionWidthFloatValue = Q19_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q20_Frame_BrickmouldorNailFin Is Nothing Then
                QV20_Frame_BrickmouldorNailFinAnswer = Q20_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Not Q21_Frame_PrepBrickmouldforStormDoor Is Nothing Then
                QV21_Frame_PrepBrickmouldforStormDoorAnswer = Q21_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
            End If
            If Not Q22_Frame_PVCMultipurposemoulding Is Nothing Then
                QV22_Frame_PVCMultipurposemouldingAnswer = Q22_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
            If Not Q24_Frame_PolyflexStrip Is Nothing Then
                QV24_Frame_PolyflexStripAnswer = Q24_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If
            If Not Q25_Frame_ExteriorFrameMaterial Is Nothing Then
                QV25_Frame_ExteriorFrameMaterialAnswer = Q25_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q26_Frame_CustomExteriorJambExtensionDepthFreeNumeric Is Nothing Then
                ' Another numeric read. The depth is kept as a float and not as an answer name, so
                ' code that prices from it works on the number directly.
                QV26_Frame_CustomExteriorJambExtensionDepthFloatValue = Q26_Frame_CustomExteriorJambExtensionDepthFreeNumeric.CurrentFloatValue
            End If
            If Not Q27_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV27_Frame_CustomJambOverallWidthFloatValue = Q27_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q28_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
                QV28_Frame_CustomExteriorJambExtensionWidthAnswer = Q28_Frame_CustomExteriorJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q29_Frame_OtherJambExtensionWidth Is Nothing Then
                QV29_Frame_OtherJambExtensionWidthAnswer = Q29_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q30_Frame_SillDepth Is Nothing Then
                QV30_Frame_SillDepthAnswer = Q30_Frame_SillDepth.CurrentAnswerBackendName
            End If
            If Not Q31_Frame_SillFinish Is Nothing Then
                QV31_Frame_SillFinishAnswer = Q31_Frame_SillFinish.CurrentAnswerBackendName
            End If
            If Not Q32_Frame_BaseJambDepth Is Nothing Then
                QV32_Frame_BaseJambDepthAnswer = Q32_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If Not Q33_Frame_SillType Is Nothing Then
                QV33_Frame_SillTypeAnswer = Q33_Frame_SillType.CurrentAnswerBackendName
            End If
            If Not Q34_Frame_SillExtension Is Nothing Then
                QV34_Frame_SillExtensionAnswer = Q34_Frame_SillExtension.CurrentAnswerBackendName
            End If
            If Not Q68_Frame_BaseJambDepthFreeNumeric Is Nothing Then
                ' The same question as QV32 read a second time, this time as a number. A change to
                ' that single question updates both cached fields the next time this method runs.
                QV68_Frame_BaseJambDepthFloatValue = Q68_Frame_BaseJambDepthFreeNumeric.CurrentFloatValue
            End If
            If Not Q98_Frame_PrepFrametoreceivekeepers Is Nothing Then
                QV98_Frame_PrepFrametoreceivekeepersAnswer = Q98_Frame_PrepFrametoreceivekeepers.CurrentAnswerBackendName
            End If
            If Not Q154_Frame_TransomFrameMaterial Is Nothing Then
                QV154_Frame_TransomFrameMaterialAnswer = Q154_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q157_Frame_BrickmouldInstallation Is Nothing Then
                QV157_Frame_BrickmouldInstallationAnswer = Q157_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            End If
            If Not Q158_Frame_BrickmouldSize Is Nothing Then
                QV158_Frame_BrickmouldSizeAnswer = Q158_Frame_BrickmouldSize.CurrentAnswerBackendName
            End If
            If Not Q159_Frame_ThermalBreakColor Is Nothing Then
                ' Last cached Frame answer. As with the other QV fields, it is refreshed only when
                ' this method runs again, so later edits to the question are not seen until the
                ' next call.
                QV159_Frame_ThermalBreakColorAnswer = Q159_Frame_ThermalBreakColor.CurrentAnswerBackendName
            End If
        End Sub

    End Class

End Class
