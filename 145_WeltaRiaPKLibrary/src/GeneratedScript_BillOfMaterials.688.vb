Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Jit-In-PK Caching Window Information Support Code - DO NOT EDIT"
  Private Partial Class WindowInfo_WNAIV35
    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Dim qGroup As QuestionGroup
      qGroup = oWindow.QuestionGroups("Color / Finish")
      Group1_ColorFinish = qGroup
      If Not qGroup Is Nothing Then
        Q2_ColorFinish_Paint = qGroup.Questions("Paint")
        Q3_ColorFinish_PaintColor = qGroup.Questions("Paint Color")
        Q7_ColorFinish_ExteriorPaintColor = qGroup.Questions("Exterior Paint Color")
        Q8_ColorFinish_ExteriorColor = qGroup.Questions("Exterior Color")
        Q9_ColorFinish_InteriorPaintColor = qGroup.Questions("Interior Paint Color")
        Q10_ColorFinish_InteriorColor = qGroup.Questions("Interior Color")
        Q11_ColorFinish_ExteriorGlassMouldingPaintColors = qGroup.Questions("Exterior Glass Moulding Paint Colors")
        Q12_ColorFinish_InteriorGlassMouldingPaintColors = qGroup.Questions("Interior Glass Moulding Paint Colors")
        Q23_ColorFinish_ExteriorFiberglassSlabPainting = qGroup.Questions("Exterior Fiberglass Slab Painting")
        Q26_ColorFinish_ExteriorGlassMouldingPainting = qGroup.Questions("Exterior Glass Moulding Painting")
        Q27_ColorFinish_Stainingmode = qGroup.Questions("Staining mode")
        Q28_ColorFinish_Stain = qGroup.Questions("Stain")
        Q29_ColorFinish_ExteriorStainColor = qGroup.Questions("Exterior Stain Color")
        Q30_ColorFinish_FactoryStainColor = qGroup.Questions("Factory Stain Color")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim parentQuestionGroup As QuestionGroup = Nothing
        If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", parentQuestionGroup, Q2_ColorFinish_Paint)
        If Q3_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", parentQuestionGroup, Q3_ColorFinish_PaintColor)
        If Q7_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", parentQuestionGroup, Q7_ColorFinish_ExteriorPaintColor)
        If Q8_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", parentQuestionGroup, Q8_ColorFinish_ExteriorColor)
        If Q9_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", parentQuestionGroup, Q9_ColorFinish_InteriorPaintColor)
        If Q10_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", parentQuestionGroup, Q10_ColorFinish_InteriorColor)
        If Q11_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Paint Colors", parentQuestionGroup, Q11_ColorFinish_ExteriorGlassMouldingPaintColors)
        If Q12_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Paint Colors", parentQuestionGroup, Q12_ColorFinish_InteriorGlassMouldingPaintColors)
        If Q23_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", parentQuestionGroup, Q23_ColorFinish_ExteriorFiberglassSlabPainting)
        If Q26_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Painting", parentQuestionGroup, Q26_ColorFinish_ExteriorGlassMouldingPainting)
        If Q27_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", parentQuestionGroup, Q27_ColorFinish_Stainingmode)
        If Q28_ColorFinish_Stain Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", parentQuestionGroup, Q28_ColorFinish_Stain)
        If Q29_ColorFinish_ExteriorStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Stain Color", parentQuestionGroup, Q29_ColorFinish_ExteriorStainColor)
        If Q30_ColorFinish_FactoryStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Factory Stain Color", parentQuestionGroup, Q30_ColorFinish_FactoryStainColor)
      End If

      If Not Q2_ColorFinish_Paint Is Nothing Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
      If Not Q3_ColorFinish_PaintColor Is Nothing Then QV3_ColorFinish_PaintColorAnswer = Q3_ColorFinish_PaintColor.CurrentAnswerBackendName
      If Not Q7_ColorFinish_ExteriorPaintColor Is Nothing Then QV7_ColorFinish_ExteriorPaintColorAnswer = Q7_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
      If Not Q8_ColorFinish_ExteriorColor Is Nothing Then QV8_ColorFinish_ExteriorColorAnswer = Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
      If Not Q9_ColorFinish_InteriorPaintColor Is Nothing Then QV9_ColorFinish_InteriorPaintColorAnswer = Q9_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
      If Not Q10_ColorFinish_InteriorColor Is Nothing Then QV10_ColorFinish_InteriorColorAnswer = Q10_ColorFinish_InteriorColor.CurrentAnswerBackendName
      If Not Q11_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then QV11_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = Q11_ColorFinish_ExteriorGlassMouldingPaintColors.CurrentAnswerBackendName
      If Not Q12_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then QV12_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = Q12_ColorFinish_InteriorGlassMouldingPaintColors.CurrentAnswerBackendName
      If Not Q23_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then QV23_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q23_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
      If Not Q26_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then QV26_ColorFinish_ExteriorGlassMouldingPaintingAnswer = Q26_ColorFinish_ExteriorGlassMouldingPainting.CurrentAnswerBackendName
      If Not Q27_ColorFinish_Stainingmode Is Nothing Then QV27_ColorFinish_StainingmodeAnswer = Q27_ColorFinish_Stainingmode.CurrentAnswerBackendName
      If Not Q28_ColorFinish_Stain Is Nothing Then QV28_ColorFinish_StainAnswer = Q28_ColorFinish_Stain.CurrentAnswerBackendName
      If Not Q29_ColorFinish_ExteriorStainColor Is Nothing Then QV29_ColorFinish_ExteriorStainColorAnswer = Q29_ColorFinish_ExteriorStainColor.CurrentAnswerBackendName
      If Not Q30_ColorFinish_FactoryStainColor Is Nothing Then QV30_ColorFinish_FactoryStainColorAnswer = Q30_ColorFinish_FactoryStainColor.CurrentAnswerBackendName
    End Sub

    <JitInPKCaching()> Private Sub InitQuestions2()
      If oWindow Is Nothing Then Return
      Dim qGroup As QuestionGroup
      qGroup = oWindow.QuestionGroups("Unit Type")
      Group4_UnitType = qGroup
      If Not qGroup Is Nothing Then
        Q5_UnitType_SwingOrientation = qGroup.Questions("Swing Orientation")
        Q6_UnitType_UnitType = qGroup.Questions("Unit Type")
        Q22_UnitType_SlabMaterial = qGroup.Questions("Slab Material")
        Q31_UnitType_FiberglassDoorTexture = qGroup.Questions("Fiberglass Door Texture")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim parentQuestionGroup As QuestionGroup = Nothing
        If Q5_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", parentQuestionGroup, Q5_UnitType_SwingOrientation)
        If Q6_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", parentQuestionGroup, Q6_UnitType_UnitType)
        If Q22_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", parentQuestionGroup, Q22_UnitType_SlabMaterial)
        If Q31_UnitType_FiberglassDoorTexture Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", parentQuestionGroup, Q31_UnitType_FiberglassDoorTexture)
      End If

      If Not Q5_UnitType_SwingOrientation Is Nothing Then QV5_UnitType_SwingOrientationAnswer = Q5_UnitType_SwingOrientation.CurrentAnswerBackendName
      If Not Q6_UnitType_UnitType Is Nothing Then QV6_UnitType_UnitTypeAnswer = Q6_UnitType_UnitType.CurrentAnswerBackendName
      If Not Q22_UnitType_SlabMaterial Is Nothing Then QV22_UnitType_SlabMaterialAnswer = Q22_UnitType_SlabMaterial.CurrentAnswerBackendName
      If Not Q31_UnitType_FiberglassDoorTexture Is Nothing Then QV31_UnitType_FiberglassDoorTextureAnswer = Q31_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
    End Sub

    <JitInPKCaching()> Private Sub InitQuestions3()
      If oWindow Is Nothing Then Return
      Dim qGroup As QuestionGroup
      qGroup = oWindow.QuestionGroups("Door Panel")
      Group13_DoorPanel = qGroup
      If Not qGroup Is Nothing Then
        Q14_DoorPanel_StandardGlazingMethod = qGroup.Questions("Standard Glazing Method")
        Q15_DoorPanel_NovatechGlassName = qGroup.Questions("Novatech Glass Name")
        Q16_DoorPanel_SpecialtyGlassName = qGroup.Questions("Specialty Glass Name")
        Q17_DoorPanel_VerreSelectGlassName = qGroup.Questions("Verre Select Glass Name")
        Q24_DoorPanel_GlassMoulding = qGroup.Questions("Glass Moulding")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim parentQuestionGroup As QuestionGroup = Nothing
        If Q14_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", parentQuestionGroup, Q14_DoorPanel_StandardGlazingMethod)
        If Q15_DoorPanel_NovatechGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", parentQuestionGroup, Q15_DoorPanel_NovatechGlassName)
        If Q16_DoorPanel_SpecialtyGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", parentQuestionGroup, Q16_DoorPanel_SpecialtyGlassName)
        If Q17_DoorPanel_VerreSelectGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Verre Select Glass Name", parentQuestionGroup, Q17_DoorPanel_VerreSelectGlassName)
        If Q24_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", parentQuestionGroup, Q24_DoorPanel_GlassMoulding)
      End If

      If Not Q14_DoorPanel_StandardGlazingMethod Is Nothing Then QV14_DoorPanel_StandardGlazingMethodAnswer = Q14_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
      If Not Q15_DoorPanel_NovatechGlassName Is Nothing Then QV15_DoorPanel_NovatechGlassNameAnswer = Q15_DoorPanel_NovatechGlassName.CurrentAnswerBackendName
      If Not Q16_DoorPanel_SpecialtyGlassName Is Nothing Then QV16_DoorPanel_SpecialtyGlassNameAnswer = Q16_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName
      If Not Q17_DoorPanel_VerreSelectGlassName Is Nothing Then QV17_DoorPanel_VerreSelectGlassNameAnswer = Q17_DoorPanel_VerreSelectGlassName.CurrentAnswerBackendName
      If Not Q24_DoorPanel_GlassMoulding Is Nothing Then QV24_DoorPanel_GlassMouldingAnswer = Q24_DoorPanel_GlassMoulding.CurrentAnswerBackendName
    End Sub

    <JitInPKCaching()> Private Sub InitQuestions4()
      If oWindow Is Nothing Then Return
      Dim qGroup As QuestionGroup
      qGroup = oWindow.QuestionGroups("Sidelite Panel")
      Group18_SidelitePanel = qGroup
      If Not qGroup Is Nothing Then
        Q19_SidelitePanel_SideliteNovatechGlassName = qGroup.Questions("Sidelite Novatech Glass Name")
        Q20_SidelitePanel_SideliteSpecialtyGlassName = qGroup.Questions("Sidelite Specialty Glass Name")
        Q21_SidelitePanel_SideliteVerreSelectGlassName = qGroup.Questions("Sidelite Verre Select Glass Name")
        Q25_SidelitePanel_SideliteGlassMoulding = qGroup.Questions("Sidelite Glass Moulding")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim parentQuestionGroup As QuestionGroup = Nothing
        If Q19_SidelitePanel_SideliteNovatechGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", parentQuestionGroup, Q19_SidelitePanel_SideliteNovatechGlassName)
        If Q20_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", parentQuestionGroup, Q20_SidelitePanel_SideliteSpecialtyGlassName)
        If Q21_SidelitePanel_SideliteVerreSelectGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Verre Select Glass Name", parentQuestionGroup, Q21_SidelitePanel_SideliteVerreSelectGlassName)
        If Q25_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", parentQuestionGroup, Q25_SidelitePanel_SideliteGlassMoulding)
      End If

      If Not Q19_SidelitePanel_SideliteNovatechGlassName Is Nothing Then QV19_SidelitePanel_SideliteNovatechGlassNameAnswer = Q19_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
      If Not Q20_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then QV20_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Q20_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
      If Not Q21_SidelitePanel_SideliteVerreSelectGlassName Is Nothing Then QV21_SidelitePanel_SideliteVerreSelectGlassNameAnswer = Q21_SidelitePanel_SideliteVerreSelectGlassName.CurrentAnswerBackendName
      If Not Q25_SidelitePanel_SideliteGlassMoulding Is Nothing Then QV25_SidelitePanel_SideliteGlassMouldingAnswer = Q25_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
      InitQuestions2()
      InitQuestions3()
      InitQuestions4()
    End Sub
  End Class

  Private Class WindowInfo_WNAIV705
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_Paint As Question
    Public QV2_ColorFinish_PaintAnswer As String
    Public Q3_ColorFinish_FrameOptionsColor As Question
    Public QV3_ColorFinish_FrameOptionsColorAnswer As String
    Public Q4_ColorFinish_PaintColor As Question
    Public QV4_ColorFinish_PaintColorAnswer As String
    Public Q5_ColorFinish_ExteriorPaintColor As Question
    Public QV5_ColorFinish_ExteriorPaintColorAnswer As String
    Public Q6_ColorFinish_ExteriorColor As Question
    Public QV6_ColorFinish_ExteriorColorAnswer As String
    Public Q7_ColorFinish_ExteriorKickPanelColor As Question
    Public QV7_ColorFinish_ExteriorKickPanelColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Dim qGroup As QuestionGroup
      qGroup = oWindow.QuestionGroups("Color / Finish")
      Group1_ColorFinish = qGroup
      If Not qGroup Is Nothing Then
        Q2_ColorFinish_Paint = qGroup.Questions("Paint")
        Q3_ColorFinish_FrameOptionsColor = qGroup.Questions("Frame Options Color")
        Q4_ColorFinish_PaintColor = qGroup.Questions("Paint Color")
        Q5_ColorFinish_ExteriorPaintColor = qGroup.Questions("Exterior Paint Color")
        Q6_ColorFinish_ExteriorColor = qGroup.Questions("Exterior Color")
        Q7_ColorFinish_ExteriorKickPanelColor = qGroup.Questions("Exterior Kick Panel Color")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim parentQuestionGroup As QuestionGroup = Nothing
        If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", parentQuestionGroup, Q2_ColorFinish_Paint)
        If Q3_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", parentQuestionGroup, Q3_ColorFinish_FrameOptionsColor)
        If Q4_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", parentQuestionGroup, Q4_ColorFinish_PaintColor)
        If Q5_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", parentQuestionGroup, Q5_ColorFinish_ExteriorPaintColor)
        If Q6_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", parentQuestionGroup, Q6_ColorFinish_ExteriorColor)
        If Q7_ColorFinish_ExteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color", parentQuestionGroup, Q7_ColorFinish_ExteriorKickPanelColor)
      End If

      If Not Q2_ColorFinish_Paint Is Nothing Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
      If Not Q3_ColorFinish_FrameOptionsColor Is Nothing Then QV3_ColorFinish_FrameOptionsColorAnswer = Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
      If Not Q4_ColorFinish_PaintColor Is Nothing Then QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName
      If Not Q5_ColorFinish_ExteriorPaintColor Is Nothing Then QV5_ColorFinish_ExteriorPaintColorAnswer = Q5_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
      If Not Q6_ColorFinish_ExteriorColor Is Nothing Then QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
      If Not Q7_ColorFinish_ExteriorKickPanelColor Is Nothing Then QV7_ColorFinish_ExteriorKickPanelColorAnswer = Q7_ColorFinish_ExteriorKickPanelColor.CurrentAnswerBackendName
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  Private Class WindowInfo_WNAIV265
    Public oWindow As AWindow
    Public Group1_ColorFinish As QuestionGroup
    Public Q2_ColorFinish_Paint As Question
    Public QV2_ColorFinish_PaintAnswer As String
    Public Q3_ColorFinish_FrameOptionsColor As Question
    Public QV3_ColorFinish_FrameOptionsColorAnswer As String
    Public Q4_ColorFinish_PaintColor As Question
    Public QV4_ColorFinish_PaintColorAnswer As String
    Public Q5_ColorFinish_ExteriorPaintColor As Question
    Public QV5_ColorFinish_ExteriorPaintColorAnswer As String
    Public Q6_ColorFinish_ExteriorColor As Question
    Public QV6_ColorFinish_ExteriorColorAnswer As String
    Public Q7_ColorFinish_ExteriorPostColor As Question
    Public QV7_ColorFinish_ExteriorPostColorAnswer As String

    <JitInPKCaching()> Private Sub InitQuestions1()
      If oWindow Is Nothing Then Return
      Dim qGroup As QuestionGroup
      qGroup = oWindow.QuestionGroups("Color / Finish")
      Group1_ColorFinish = qGroup
      If Not qGroup Is Nothing Then
        Q2_ColorFinish_Paint = qGroup.Questions("Paint")
        Q3_ColorFinish_FrameOptionsColor = qGroup.Questions("Frame Options Color")
        Q4_ColorFinish_PaintColor = qGroup.Questions("Paint Color")
        Q5_ColorFinish_ExteriorPaintColor = qGroup.Questions("Exterior Paint Color")
        Q6_ColorFinish_ExteriorColor = qGroup.Questions("Exterior Color")
        Q7_ColorFinish_ExteriorPostColor = qGroup.Questions("Exterior Post Color")
      End If

      If Not oWindow.ParentWindow Is Nothing Then
        Dim parentQuestionGroup As QuestionGroup = Nothing
        If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", parentQuestionGroup, Q2_ColorFinish_Paint)
        If Q3_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", parentQuestionGroup, Q3_ColorFinish_FrameOptionsColor)
        If Q4_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", parentQuestionGroup, Q4_ColorFinish_PaintColor)
        If Q5_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", parentQuestionGroup, Q5_ColorFinish_ExteriorPaintColor)
        If Q6_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", parentQuestionGroup, Q6_ColorFinish_ExteriorColor)
        If Q7_ColorFinish_ExteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Post Color", parentQuestionGroup, Q7_ColorFinish_ExteriorPostColor)
      End If

      If Not Q2_ColorFinish_Paint Is Nothing Then QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
      If Not Q3_ColorFinish_FrameOptionsColor Is Nothing Then QV3_ColorFinish_FrameOptionsColorAnswer = Q3_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
      If Not Q4_ColorFinish_PaintColor Is Nothing Then QV4_ColorFinish_PaintColorAnswer = Q4_ColorFinish_PaintColor.CurrentAnswerBackendName
      If Not Q5_ColorFinish_ExteriorPaintColor Is Nothing Then QV5_ColorFinish_ExteriorPaintColorAnswer = Q5_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
      If Not Q6_ColorFinish_ExteriorColor Is Nothing Then QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
      If Not Q7_ColorFinish_ExteriorPostColor Is Nothing Then QV7_ColorFinish_ExteriorPostColorAnswer = Q7_ColorFinish_ExteriorPostColor.CurrentAnswerBackendName
    End Sub

    <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  Private Partial Class WindowInfo_WNAIV22
    Public oWindow As AWindow
    Public CF_IsSillExtended As Boolean
    Public Group1_Frame As QuestionGroup
    Public Q2_Frame_SillDepth As Question
    Public QV2_Frame_SillDepthAnswer As String
    Public Q3_Frame_SillType As Question
    Public QV3_Frame_SillTypeAnswer As String
    Public Q4_Frame_SillExtendedtositbrickmould As Question
    Public QV4_Frame_SillExtendedtositbrickmouldAnswer As String
    Public Q5_Frame_SillFinish As Question
    Public QV5_Frame_SillFinishAnswer As String
  End Class   'WindowInfo_WNAIV22

#End Region   'Window-Specific Information Gathering Functions
End Class
