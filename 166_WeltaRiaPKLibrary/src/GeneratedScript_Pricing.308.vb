' Builds per-window pricing context objects by capturing question objects and their current
' backend answers, frame and call dimensions, and a few identifiers from a window, grille app or
' window set. In WindowInfo_PB4 the constructor first seeds sentinel values, then stores the
' window, then runs the initializers in a fixed order, one question group at a time, with
' dimensions last. Each question group is looked up by its display name in the window's own
' QuestionGroups. Any question not found there is requested from the parent window through
' FindQuestion. Answers are then copied into the QV fields, so later pricing logic reads plain
' strings and numbers instead of the live question objects; GrilleAppInfo_PB4 and
' WindowSetInfo_PB4 follow the same store-then-initialize pattern on their own source objects.
Option Strict Off
Imports System.Math
Imports ZALDETIA.Data
Imports ZALDETIA.Protocol.Specifications
Imports WeltaRia.PKLibraryService
Imports WeltaRia.PKLibrary.Interface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Friend Class WindowInfo_PB4

        ''' <summary>
        ''' Resolves the four Glass questions and snapshots their answers. It works in three passes:
        ''' the window's own "Glass" group, then the parent window for any question still
        ''' unresolved, then copying each resolved question's CurrentAnswerBackendName into its QV
        ''' field.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()

            ' The constructor stores oWindow before calling this method, so this exit is taken
            ' only when the window passed to the constructor was Nothing; every Glass field then
            ' keeps the value it already had.
            If oWindow Is Nothing Then Exit Sub

            ' The group field is overwritten even when the lookup yields Nothing, so a missing
            ' "Glass" group skips the block below and leaves all four question fields unassigned
            ' by the local pass.
            Group3_Glass = oWindow.QuestionGroups.Item("Glass")
            ' Question names must match the configured display names exactly, because they are
            ' used as keys into the group's Questions collection.
            If Not Group3_Glass Is Nothing Then
                Q4_Glass_GlassType = Group3_Glass.Questions.Item("Glass Type")
                Q5_Glass_GlazingMethod = Group3_Glass.Questions.Item("Glazing Method")
                Q30_Glass_ExteriorPanelGlassType = Group3_Glass.Questions.Item("Exterior Panel Glass Type")
                Q31_Glass_InteriorPanelGlassType = Group3_Glass.Questions.Item("Interior Panel Glass Type")
            End If

            ' The parent fallback runs per question, not per group. For example, if this window's
            ' "Glass" group holds "Glass Type" but not "Glazing Method", only Q5 is requested from
            ' the parent, and Q4 keeps the local question.
            If Not oWindow.ParentWindow Is Nothing Then
                ' qg is only a scratch argument for FindQuestion; it is shared by all four calls,
                ' and its value is never read afterwards in this method.
                Dim qg As QuestionGroup = Nothing
                ' A question that the window's own group already supplied is never replaced by the
                ' parent's, because each call is guarded by the Is Nothing test.
                If Q4_Glass_GlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", qg, Q4_Glass_GlassType)
                If Q5_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", qg, Q5_Glass_GlazingMethod)
                If Q30_Glass_ExteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", qg, Q30_Glass_ExteriorPanelGlassType)
                If Q31_Glass_InteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", qg, Q31_Glass_InteriorPanelGlassType)
            End If

            ' When a question is found neither locally nor on the parent, its QV answer field is
            ' left as it was, so later code can see an unset answer rather than a stale one from
            ' another question.
            If Not Q4_Glass_GlassType Is Nothing Then
                QV4_Glass_GlassTypeAnswer = Q4_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Not Q5_Glass_GlazingMethod Is Nothing Then
                QV5_Glass_GlazingMethodAnswer = Q5_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            If Not Q30_Glass_ExteriorPanelGlassType Is Nothing Then
                QV30_Glass_ExteriorPanelGlassTypeAnswer = Q30_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Not Q31_Glass_InteriorPanelGlassType Is Nothing Then
                QV31_Glass_InteriorPanelGlassTypeAnswer = Q31_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Frame questions in the same three passes as the Glass group. Two of them
        ''' are free-numeric questions whose numbers are kept via CurrentFloatValue instead of a
        ''' backend answer name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()

            If oWindow Is Nothing Then Exit Sub

            ' Every Frame question name below is also repeated in the parent fallback, so renaming
            ' a question means changing both strings, or the fallback will look for a different
            ' name than the local lookup.
            Group6_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group6_Frame Is Nothing Then
                Q7_Frame_BaseJambDepth = Group6_Frame.Questions.Item("Base Jamb Depth")
                ' The doubled quotes are Visual Basic string escapes, so the key is the text
                ' Interior PVC "J" Trim 3/4" with literal inch and quote marks; the identical
                ' literal is needed in the fallback call.
                Q14_Frame_InteriorPVCJTrim34 = Group6_Frame.Questions.Item("Interior PVC ""J"" Trim 3/4""")
                Q15_Frame_InteriorFrameMaterial = Group6_Frame.Questions.Item("Interior Frame Material")
                Q16_Frame_SillFinish = Group6_Frame.Questions.Item("Sill Finish")
                Q19_Frame_SillType = Group6_Frame.Questions.Item("Sill Type")
                Q20_Frame_AnodizedSillExtension = Group6_Frame.Questions.Item("Anodized Sill Extension")
                Q21_Frame_BrickmouldorNailFin = Group6_Frame.Questions.Item("Brickmould or Nail Fin")
                Q22_Frame_JambWidth = Group6_Frame.Questions.Item("Jamb Width")
                Q23_Frame_OtherJambExtensionWidth = Group6_Frame.Questions.Item("Other Jamb Extension Width")
                Q24_Frame_InteriorJambExtensionApplicationMethod = Group6_Frame.Questions.Item("Interior Jamb Extension Application Method")
                ' This is a free-numeric question. Only its numeric current value is copied below,
                ' into QV25, and no backend answer name is kept for it.
                Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group6_Frame.Questions.Item("Custom Interior Jamb Extension Width")
                Q32_Frame_ExteriorFrameMaterial = Group6_Frame.Questions.Item("Exterior Frame Material")
                Q47_Frame_CustomJambOverallWidthFreeNumeric = Group6_Frame.Questions.Item("Custom Jamb Overall Width")
                Q52_Frame_TransomFrameMaterial = Group6_Frame.Questions.Item("Transom Frame Material")
            End If

            ' Skipped entirely when the window has no parent, in which case only questions from
            ' this window's own Frame group are resolved.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q7_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", qg, Q7_Frame_BaseJambDepth)
                ' Must stay byte-for-byte the same as the escaped key in the local lookup so that
                ' both passes look for the same question.
                If Q14_Frame_InteriorPVCJTrim34 Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", qg, Q14_Frame_InteriorPVCJTrim34)
                If Q15_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", qg, Q15_Frame_InteriorFrameMaterial)
                If Q16_Frame_SillFinish Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", qg, Q16_Frame_SillFinish)
                If Q19_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", qg, Q19_Frame_SillType)
                If Q20_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", qg, Q20_Frame_AnodizedSillExtension)
                If Q21_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", qg, Q21_Frame_BrickmouldorNailFin)
                If Q22_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", qg, Q22_Frame_JambWidth)
                If Q23_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", qg, Q23_Frame_OtherJambExtensionWidth)
                If Q24_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", qg, Q24_Frame_InteriorJambExtensionApplicationMethod)
                If Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", qg, Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                If Q32_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", qg, Q32_Frame_ExteriorFrameMaterial)
                If Q47_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", qg, Q47_Frame_CustomJambOverallWidthFreeNumeric)
                If Q52_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", qg, Q52_Frame_TransomFrameMaterial)
            End If

            ' Each answer copy is guarded separately, so one missing question does not stop the
            ' others from being captured.
            If Not Q7_Frame_BaseJambDepth Is Nothing Then
                QV7_Frame_BaseJambDepthAnswer = Q7_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If Not Q14_Frame_InteriorPVCJTrim34 Is Nothing Then
                QV14_Frame_InteriorPVCJTrim34Answer = Q14_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            End If
            If Not Q15_Frame_InteriorFrameMaterial Is Nothing Then
                QV15_Frame_InteriorFrameMaterialAnswer = Q15_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q16_Frame_SillFinish Is Nothing Then
                QV16_Frame_SillFinishAnswer = Q16_Frame_SillFinish.CurrentAnswerBackendName
            End If
            If Not Q19_Frame_SillType Is Nothing Then
                QV19_Frame_SillTypeAnswer = Q19_Frame_SillType.CurrentAnswerBackendName
            End If
            If Not Q20_Frame_AnodizedSillExtension Is Nothing Then
                QV20_Frame_AnodizedSillExtensionAnswer = Q20_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
            If Not Q21_Frame_BrickmouldorNailFin Is Nothing Then
                QV21_Frame_BrickmouldorNailFinAnswer = Q21_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Not Q22_Frame_JambWidth Is Nothing Then
                QV22_Frame_JambWidthAnswer = Q22_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q23_Frame_OtherJambExtensionWidth Is Nothing Then
                QV23_Frame_OtherJambExtensionWidthAnswer = Q23_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q24_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
                QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = Q24_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
            ' QV25 was set to -1 by the constructor. It stays -1 when the question is found
            ' neither on this window nor on its parent, so -1 marks an absent value as distinct
            ' from a real width such as 0.5.
            If Not Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                QV25_Frame_CustomInteriorJambExtensionWidthFloatValue = Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q32_Frame_ExteriorFrameMaterial Is Nothing Then
                QV32_Frame_ExteriorFrameMaterialAnswer = Q32_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            ' Same handling as QV25. With no "Custom Jamb Overall Width" question anywhere, QV47
            ' remains -1 after construction.
            If Not Q47_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV47_Frame_CustomJambOverallWidthFloatValue = Q47_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q52_Frame_TransomFrameMaterial Is Nothing Then
                QV52_Frame_TransomFrameMaterialAnswer = Q52_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the six Hardware questions (lock, keying, color, security bar, footlock,
        ''' meeting sash) using the same local-group, parent-fallback and answer-copy sequence.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions4()

            If oWindow Is Nothing Then Exit Sub

            ' When the window lacks a "Hardware" group, all six question fields stay unassigned
            ' here and every one of them is requested from the parent below.
            Group10_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group10_Hardware Is Nothing Then
                Q11_Hardware_LockType = Group10_Hardware.Questions.Item("Lock Type")
                Q12_Hardware_KeyedOption = Group10_Hardware.Questions.Item("Keyed Option")
                Q13_Hardware_LockColor = Group10_Hardware.Questions.Item("Lock Color")
                Q17_Hardware_SecurityBar = Group10_Hardware.Questions.Item("Security Bar")
                Q18_Hardware_Footlock = Group10_Hardware.Questions.Item("Footlock")
                Q36_Hardware_ReinforcedMeetingSash = Group10_Hardware.Questions.Item("Reinforced Meeting Sash")
            End If

            ' The group and question name pairs passed to FindQuestion repeat the local keys
            ' exactly, so the parent is searched for the same questions.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q11_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", qg, Q11_Hardware_LockType)
                If Q12_Hardware_KeyedOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", qg, Q12_Hardware_KeyedOption)
                If Q13_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", qg, Q13_Hardware_LockColor)
                If Q17_Hardware_SecurityBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", qg, Q17_Hardware_SecurityBar)
                If Q18_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", qg, Q18_Hardware_Footlock)
                If Q36_Hardware_ReinforcedMeetingSash Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", qg, Q36_Hardware_ReinforcedMeetingSash)
            End If

            ' All Hardware answers are text answers taken from CurrentAnswerBackendName; none of
            ' them are numeric.
            If Not Q11_Hardware_LockType Is Nothing Then
                QV11_Hardware_LockTypeAnswer = Q11_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Not Q12_Hardware_KeyedOption Is Nothing Then
                QV12_Hardware_KeyedOptionAnswer = Q12_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
            If Not Q13_Hardware_LockColor Is Nothing Then
                QV13_Hardware_LockColorAnswer = Q13_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If Not Q17_Hardware_SecurityBar Is Nothing Then
                QV17_Hardware_SecurityBarAnswer = Q17_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
            If Not Q18_Hardware_Footlock Is Nothing Then
                QV18_Hardware_FootlockAnswer = Q18_Hardware_Footlock.CurrentAnswerBackendName
            End If
            If Not Q36_Hardware_ReinforcedMeetingSash Is Nothing Then
                QV36_Hardware_ReinforcedMeetingSashAnswer = Q36_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the three Base Color questions. Here the group name and one question name are
        ''' both "Base Color", so the same string appears as group and question key.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions5()

            If oWindow Is Nothing Then Exit Sub

            ' The group key and the first question key are deliberately the same text. The group
            ' is looked up in QuestionGroups and the question inside that group's Questions, so
            ' they do not collide.
            Group26_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Not Group26_BaseColor Is Nothing Then
                Q27_BaseColor_BaseColor = Group26_BaseColor.Questions.Item("Base Color")
                Q28_BaseColor_ExteriorAluminumBaseColor = Group26_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q29_BaseColor_InteriorAluminumBaseColor = Group26_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If

            ' The fallback passes "Base Color" twice, first as the group and then as the question,
            ' matching the local lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q27_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qg, Q27_BaseColor_BaseColor)
                If Q28_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", qg, Q28_BaseColor_ExteriorAluminumBaseColor)
                If Q29_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", qg, Q29_BaseColor_InteriorAluminumBaseColor)
            End If

            If Not Q27_BaseColor_BaseColor Is Nothing Then
                QV27_BaseColor_BaseColorAnswer = Q27_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Not Q28_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV28_BaseColor_ExteriorAluminumBaseColorAnswer = Q28_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Not Q29_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                QV29_BaseColor_InteriorAluminumBaseColorAnswer = Q29_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the two Screen questions and copies their backend answers, using the same three
        ''' passes as the other groups.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions6()

            If oWindow Is Nothing Then Exit Sub

            Group33_Screen = oWindow.QuestionGroups.Item("Screen")
            If Not Group33_Screen Is Nothing Then
                Q34_Screen_ScreenOption = Group33_Screen.Questions.Item("Screen Option")
                Q35_Screen_ScreenMesh = Group33_Screen.Questions.Item("Screen Mesh")
            End If

            ' A window without its own "Screen" group gets both Screen questions from the parent,
            ' if the parent has them.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q34_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", qg, Q34_Screen_ScreenOption)
                If Q35_Screen_ScreenMesh Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Mesh", qg, Q35_Screen_ScreenMesh)
            End If

            If Not Q34_Screen_ScreenOption Is Nothing Then
                QV34_Screen_ScreenOptionAnswer = Q34_Screen_ScreenOption.CurrentAnswerBackendName
            End If
            If Not Q35_Screen_ScreenMesh Is Nothing Then
                QV35_Screen_ScreenMeshAnswer = Q35_Screen_ScreenMesh.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Unit Type questions for product branding and operation/venting, with the
        ''' same parent fallback.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions7()

            If oWindow Is Nothing Then Exit Sub

            Group37_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group37_UnitType Is Nothing Then
                Q38_UnitType_ProductBranding = Group37_UnitType.Questions.Item("Product Branding")
                ' The key includes the spaces around the slash, and it must match the configured
                ' question name exactly for the lookup to succeed.
                Q46_UnitType_OperationVenting = Group37_UnitType.Questions.Item("Operation / Venting")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q38_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", qg, Q38_UnitType_ProductBranding)
                If Q46_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", qg, Q46_UnitType_OperationVenting)
            End If

            If Not Q38_UnitType_ProductBranding Is Nothing Then
                QV38_UnitType_ProductBrandingAnswer = Q38_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
            If Not Q46_UnitType_OperationVenting Is Nothing Then
                QV46_UnitType_OperationVentingAnswer = Q46_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the six Color / Finish questions, covering paint and interior/exterior colors,
        ''' and copies their backend answers.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions8()

            If oWindow Is Nothing Then Exit Sub

            ' The group key includes the spaced slash, and the same text is reused in every
            ' fallback call below.
            Group39_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group39_ColorFinish Is Nothing Then
                Q40_ColorFinish_Paint = Group39_ColorFinish.Questions.Item("Paint")
                Q54_ColorFinish_ExteriorPaintColor = Group39_ColorFinish.Questions.Item("Exterior Paint Color")
                Q55_ColorFinish_InteriorPaintColor = Group39_ColorFinish.Questions.Item("Interior Paint Color")
                Q56_ColorFinish_ExteriorColor = Group39_ColorFinish.Questions.Item("Exterior Color")
                Q57_ColorFinish_InteriorColor = Group39_ColorFinish.Questions.Item("Interior Color")
                Q58_ColorFinish_PaintColor = Group39_ColorFinish.Questions.Item("Paint Color")
            End If

            ' Each of the six questions falls back to the parent on its own, so a window may mix
            ' local and inherited color answers.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q40_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qg, Q40_ColorFinish_Paint)
                If Q54_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", qg, Q54_ColorFinish_ExteriorPaintColor)
                If Q55_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", qg, Q55_ColorFinish_InteriorPaintColor)
                If Q56_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qg, Q56_ColorFinish_ExteriorColor)
                If Q57_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", qg, Q57_ColorFinish_InteriorColor)
                If Q58_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qg, Q58_ColorFinish_PaintColor)
            End If

            If Not Q40_ColorFinish_Paint Is Nothing Then
                QV40_ColorFinish_PaintAnswer = Q40_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Not Q54_ColorFinish_ExteriorPaintColor Is Nothing Then
                QV54_ColorFinish_ExteriorPaintColorAnswer = Q54_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Not Q55_ColorFinish_InteriorPaintColor Is Nothing Then
                QV55_ColorFinish_InteriorPaintColorAnswer = Q55_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            End If
            If Not Q56_ColorFinish_ExteriorColor Is Nothing Then
                QV56_ColorFinish_ExteriorColorAnswer = Q56_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Not Q57_ColorFinish_InteriorColor Is Nothing Then
                QV57_ColorFinish_InteriorColorAnswer = Q57_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If Not Q58_ColorFinish_PaintColor Is Nothing Then
                QV58_ColorFinish_PaintColorAnswer = Q58_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the four Door Panel glazing questions and copies their backend answers,
        ''' following the same pattern as the Glass group.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions9()

            If oWindow Is Nothing Then Exit Sub

            Group48_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group48_DoorPanel Is Nothing Then
                Q49_DoorPanel_StandardGlazingType = Group48_DoorPanel.Questions.Item("Standard Glazing Type")
                Q50_DoorPanel_StandardGlazingMethod = Group48_DoorPanel.Questions.Item("Standard Glazing Method")
                Q51_DoorPanel_EnergeticGlass = Group48_DoorPanel.Questions.Item("Energetic Glass")
                Q53_DoorPanel_DoorGlassFamily = Group48_DoorPanel.Questions.Item("Door Glass Family")
            End If

            ' As elsewhere, only questions still Nothing after the local pass are requested from
            ' the parent window.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q49_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", qg, Q49_DoorPanel_StandardGlazingType)
                If Q50_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", qg, Q50_DoorPanel_StandardGlazingMethod)
                If Q51_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", qg, Q51_DoorPanel_EnergeticGlass)
                If Q53_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", qg, Q53_DoorPanel_DoorGlassFamily)
            End If

            If Not Q49_DoorPanel_StandardGlazingType Is Nothing Then
                QV49_DoorPanel_StandardGlazingTypeAnswer = Q49_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If
            If Not Q50_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV50_DoorPanel_StandardGlazingMethodAnswer = Q50_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Not Q51_DoorPanel_EnergeticGlass Is Nothing Then
                QV51_DoorPanel_EnergeticGlassAnswer = Q51_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If
            If Not Q53_DoorPanel_DoorGlassFamily Is Nothing Then
                QV53_DoorPanel_DoorGlassFamilyAnswer = Q53_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Reads four named dimensions from the window itself. Unlike the questions, dimensions
        ''' have no parent-window fallback.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitDimensions()

            If oWindow Is Nothing Then Exit Sub

            ' FindDimension receives the D field to resolve; the result is tested for Nothing
            ' right after the call before its Value is read.
            oWindow.FindDimension("Frame Height", D8_FrameHeightFree)
            ' If the window has no "Frame Height" dimension, DV8 keeps the -1 set in the
            ' constructor. For example, a window with only width dimensions ends with DV8 = -1 and
            ' DV9 holding the width.
            If D8_FrameHeightFree IsNot Nothing Then DV8_FrameHeightValue = D8_FrameHeightFree.Value
            oWindow.FindDimension("Frame Width", D9_FrameWidthFree)
            If D9_FrameWidthFree IsNot Nothing Then DV9_FrameWidthValue = D9_FrameWidthFree.Value
            oWindow.FindDimension("Call Width", D44_CallWidthFree)
            If D44_CallWidthFree IsNot Nothing Then DV44_CallWidthValue = D44_CallWidthFree.Value
            oWindow.FindDimension("Call Height", D45_CallHeightFree)
            If D45_CallHeightFree IsNot Nothing Then DV45_CallHeightValue = D45_CallHeightFree.Value
        End Sub

        ''' <summary>
        ''' Builds a pricing context for one window. Defaults must be assigned first, then oWindow,
        ''' and only then the initializers, because each initializer exits early while oWindow is
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal _
        oWindow As WeltaRia.AWindow)
            ' Shape and product-type fields start as eNotSet, so they have a defined value even
            ' when the window is Nothing and no initializer runs.
            iShape = WeltaRia.WindowTypes.eNotSet
            iPType = WeltaRia.ProductTypes.eNotSet
            iBasePType = WeltaRia.ProductTypes.eNotSet
            ' Each instance gets its own new GlassList, so glass entries are never shared between
            ' window contexts.
            oGlassList = New GlassList
            ' All CFNotSet_ flags start True on every new instance, independent of any previously
            ' built context.
            CFNotSet_IsTypicalGrillePattern = True
            CFNotSet_isTopliteJamb55925 = True
            CFNotSet_isTopliteJamb9261225 = True
            CFNotSet_isTopliteJamb055 = True
            CFNotSet_isTopliteJamb63758825 = True
            CFNotSet_isTopliteJamb9975 = True
            CFNotSet_isTopliteJamb9825115 = True
            CFNotSet_isTopliteJamb11625135 = True
            CFNotSet_isTopliteJamb0975 = True
            CFNotSet_isTopliteJamb9825135 = True
            CFNotSet_ConfigurationContainsTransomRectangle = True
            ' The -1 defaults for the two free-numeric answers and the four dimension values are
            ' what remain whenever a lookup finds nothing.
            QV25_Frame_CustomInteriorJambExtensionWidthFloatValue = -1
            QV47_Frame_CustomJambOverallWidthFloatValue = -1
            ' Set before InitDimensions runs, which overwrites these values only for dimensions
            ' that exist on the window.
            DV8_FrameHeightValue = -1
            DV9_FrameWidthValue = -1
            DV44_CallWidthValue = -1
            DV45_CallHeightValue = -1
            ' This must come before the Init calls; assigning it later would make every
            ' initializer exit at its Nothing check and leave only the defaults.
            Me.oWindow = oWindow
            ' The initializers run in a fixed order, ending with dimensions. Each one writes only
            ' its own group's fields, so the order only decides which lookups happen first.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitQuestions7()
            InitQuestions8()
            InitQuestions9()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one grille application: its GAI index and three questions with their backend
    ''' answers. The questions are read directly from the grille app, with no groups and no parent
    ''' fallback.
    ''' </summary>
    Friend Class GrilleAppInfo_PB4

        ''' <summary>
        ''' Source grille app. It is assigned by the constructor before any initializer runs.
        ''' </summary>
        Public ga As WeltaRia.AGrilleApp
        ''' <summary>
        ''' Copy of ga.GAI; it stays 0, the Integer default, when the constructor receives Nothing.
        ''' </summary>
        Public iGAI As Integer

        Public Q41_ga_PaintGrilles As WeltaRia.Question
        Public QV41_ga_PaintGrillesAnswer As String
        Public Q42_ga_Paintedgrillconfiguration As WeltaRia.Question
        Public QV42_ga_PaintedgrillconfigurationAnswer As String
        Public Q43_ga_SpacerBarIncluded As WeltaRia.Question
        Public QV43_ga_SpacerBarIncludedAnswer As String

        ''' <summary>
        ''' Copies the grille app's GAI value into iGAI. Like every initializer here, it does
        ''' nothing when ga is Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()

            If ga Is Nothing Then Exit Sub

            ' The value is copied once at construction, so later changes to ga.GAI are not
            ' reflected in iGAI.
            iGAI = ga.GAI
        End Sub

        ''' <summary>
        ''' Looks up the three grille questions by name in ga.Questions and copies the backend
        ''' answer of each one found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()

            If ga Is Nothing Then Exit Sub

            ' These questions are looked up only on this grille app. A Nothing result leaves the
            ' matching QV field at Nothing, since no fallback source exists.
            Q41_ga_PaintGrilles = ga.Questions.Item("Paint Grilles")
            Q42_ga_Paintedgrillconfiguration = ga.Questions.Item("Painted grill configuration")
            Q43_ga_SpacerBarIncluded = ga.Questions.Item("Spacer Bar Included")

            ' Answers are captured once. A later change to the question's current answer does not
            ' update the QV field.
            If Not Q41_ga_PaintGrilles Is Nothing Then
                QV41_ga_PaintGrillesAnswer = Q41_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Not Q42_ga_Paintedgrillconfiguration Is Nothing Then
                QV42_ga_PaintedgrillconfigurationAnswer = Q42_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            End If
            If Not Q43_ga_SpacerBarIncluded Is Nothing Then
                QV43_ga_SpacerBarIncludedAnswer = Q43_ga_SpacerBarIncluded.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the grille app first, then runs InitOtherFields and InitQuestions1, which both
        ''' rely on ga being set.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal _
        ga As WeltaRia.AGrilleApp)
            ' Must come before the Init calls, since both exit immediately while ga is Nothing.
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of a window set's series ID, following the same store-then-initialize pattern as
    ''' the other context classes.
    ''' </summary>
    Friend Class WindowSetInfo_PB4

        Public windowSet As WeltaRia.AWindowset
        Public iWSSeries As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()

            If windowSet Is Nothing Then Exit Sub

            ' The series ID is copied once; iWSSeries stays 0 when the window set is Nothing.
            iWSSeries = windowSet.SeriesID
        End Sub

        ''' <summary>
        ''' Stores the window set and then copies its series ID, in that order, because
        ''' InitOtherFields reads the stored field.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal _
        windowSet As WeltaRia.AWindowset)
            ' Assigned before InitOtherFields, which would otherwise return early and leave
            ' iWSSeries at 0.
            Me.windowSet = windowSet
            InitOtherFields()
        End Sub
    End Class

    Partial Private Class WindowInfo_ChoosePB7

        ''' <summary>
        ''' Unlike the classes above, these are plain public fields with no initializer methods
        ''' declared alongside them, so their values come from direct assignment.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sPType As String
    End Class

End Class
