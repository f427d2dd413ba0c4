Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Private Partial Class WindowSetInfo_PB8

        <JitInPKCaching()> _
        Public Sub New(ByVal windowSet As AWindowset)
            Me.windowSet = windowSet
            ' This call runs after the field above is set. Any initializer that reads
            ' windowSet therefore sees the set passed in, not Nothing.
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' This is a lighter per-unit cache than WindowInfo_PB9. It holds only the series and the
    ''' text form of the product type, both taken once in the constructor.
    ''' </summary>
    Private Class WindowInfo_ChoosePB9
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public sPType As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' If there is no window, the guard returns at once. iSeriesID keeps 0 and sPType
            ' keeps Nothing, so callers must accept those defaults.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            ' This stores the string form of ProductType. Compare it with text, not with the
            ' ProductTypes value.
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' This call must come after oWindow is stored. Otherwise InitOtherFields would hit
            ' the Nothing guard and leave iSeriesID at 0 and sPType at Nothing.
            InitOtherFields()
        End Sub
    End Class

    Private Partial Class WindowInfo_PB9
        ''' <summary>
        ''' This is a per-unit cache. The shape, type, grille and glass data, plus the glass,
        ''' unit-type and frame answers, are read from oWindow once. Any answer the unit lacks
        ''' is then taken from its parent.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public sPType As String
        Public iGPI As Integer

        ' CF Cache Management for the function IsIGLOOStockSize
        Public CF_IsIGLOOStockSize As Boolean

        ' CF Cache Management for the function IsAllPVCSill
        Public CF_IsAllPVCSill As Boolean

        ' CF Cache Management for the function IsTypicalGrillePattern
        Public CF_IsTypicalGrillePattern As Boolean

        ' CF Cache Management for the function IsClientIDR1101
        Public CF_IsClientIDR1101 As Boolean

        ' CF Cache Management for the function IsClientGroupSYVALIX
        Public CF_IsClientGroupSYVALIX As Boolean

        ' CF Cache Management for the function IsClientIDO4877
        Public CF_IsClientIDO4877 As Boolean

        ' CF Cache Management for the Variable 'IsDirectSetMulledAsSidelite'
        Public CF_IsDirectSetMulledAsSidelite As Boolean

        ' CF Cache Management for the function isTopliteJamb55925
        Public CF_isTopliteJamb55925 As Boolean

        ' CF Cache Management for the function isTopliteJamb9261225
        Public CF_isTopliteJamb9261225 As Boolean

        ' CF Cache Management for the function isTopliteHeight61199
        Public CF_isTopliteHeight61199 As Boolean

        ' CF Cache Management for the function isTopliteHeight121999
        Public CF_isTopliteHeight121999 As Boolean

        ' CF Cache Management for the function isTopliteHeight202799
        Public CF_isTopliteHeight202799 As Boolean

        ' CF Cache Management for the function isTopliteHeight2836
        Public CF_isTopliteHeight2836 As Boolean

        ' CF Cache Management for the function isTopliteHeight101299
        Public CF_isTopliteHeight101299 As Boolean

        ' CF Cache Management for the function isTopliteHeight131999
        Public CF_isTopliteHeight131999 As Boolean

        ' CF Cache Management for the function isTopliteJamb055
        Public CF_isTopliteJamb055 As Boolean

        ' CF Cache Management for the function isTopliteJamb63758825
        Public CF_isTopliteJamb63758825 As Boolean

        ' CF Cache Management for the function isTopliteJamb9975
        Public CF_isTopliteJamb9975 As Boolean

        ' CF Cache Management for the function isTopliteJamb9825115
        Public CF_isTopliteJamb9825115 As Boolean

        ' CF Cache Management for the function isTopliteJamb11625135
        Public CF_isTopliteJamb11625135 As Boolean

        ' CF Cache Management for the function isTopliteJamb0975
        Public CF_isTopliteJamb0975 As Boolean

        ' CF Cache Management for the function isTopliteJamb9825135
        Public CF_isTopliteJamb9825135 As Boolean

        ' CF Cache Management for the function ConfigurationContainsQuadSlider
        Public CF_ConfigurationContainsQuadSlider As Boolean

        ' Group 'Glass' (Glass) in Window.au3
        Public Group1_Glass As QuestionGroup

        ' Question 'Glass Type' (Q2_Glass_GlassType) in Group 'Glass' (Group1_Glass) in Window.au3
        Public Q2_Glass_GlassType As Question
        ''' <summary>
        ''' This stays Nothing until InitQuestions1 finds Glass Type on the unit or its parent.
        ''' </summary>
        Public QV2_Glass_GlassTypeAnswer As String

        ' Question 'Glazing Method' (Q4_Glass_GlazingMethod) in Group 'Glass' (Group1_Glass) in Window.au3
        Public Q4_Glass_GlazingMethod As Question
        Public QV4_Glass_GlazingMethodAnswer As String

        ' Question 'Exterior Panel Glass Type' (Q7_Glass_ExteriorPanelGlassType) in Group 'Glass' (Group1_Glass) in Window.au3
        Public Q7_Glass_ExteriorPanelGlassType As Question
        Public QV7_Glass_ExteriorPanelGlassTypeAnswer As String

        ' Question 'Interior Panel Glass Type' (Q8_Glass_InteriorPanelGlassType) in Group 'Glass' (Group1_Glass) in Window.au3
        Public Q8_Glass_InteriorPanelGlassType As Question
        Public QV8_Glass_InteriorPanelGlassTypeAnswer As String

        ' Group 'Unit Type' (Unit Type) in Window.au3
        Public Group5_UnitType As QuestionGroup

        ' Question 'Operating Panel (Exterior View)' (Q6_UnitType_OperatingPanelExteriorView) in Group 'Unit Type' (Group5_UnitType) in Window.au3
        Public Q6_UnitType_OperatingPanelExteriorView As Question
        Public QV6_UnitType_OperatingPanelExteriorViewAnswer As String

        ' Question 'Assembly' (Q45_UnitType_Assembly) in Group 'Unit Type' (Group5_UnitType) in Window.au3
        Public Q45_UnitType_Assembly As Question
        Public QV45_UnitType_AssemblyAnswer As String

        ' Question 'Product Branding' (Q46_UnitType_ProductBranding) in Group 'Unit Type' (Group5_UnitType) in Window.au3
        Public Q46_UnitType_ProductBranding As Question
        Public QV46_UnitType_ProductBrandingAnswer As String

        ' Question 'Slider/Panel Sets' (Q53_UnitType_SliderPanelSets) in Group 'Unit Type' (Group5_UnitType) in Window.au3
        Public Q53_UnitType_SliderPanelSets As Question
        Public QV53_UnitType_SliderPanelSetsAnswer As String

        ' Question 'Operation / Venting' (Q61_UnitType_OperationVenting) in Group 'Unit Type' (Group5_UnitType) in Window.au3
        Public Q61_UnitType_OperationVenting As Question
        Public QV61_UnitType_OperationVentingAnswer As String

        ' Question 'Template Required' (Q72_UnitType_TemplateRequired) in Group 'Unit Type' (Group5_UnitType) in Window.au3
        Public Q72_UnitType_TemplateRequired As Question
        Public QV72_UnitType_TemplateRequiredAnswer As String

        ' Group 'Frame' (Frame) in Window.au3
        Public Group10_Frame As QuestionGroup

        ' Question 'Base Jamb Depth' (Q11_Frame_BaseJambDepth) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q11_Frame_BaseJambDepth As Question
        Public QV11_Frame_BaseJambDepthAnswer As String

        ' Question 'Jamb Width(Free Numeric)' (Q12_Frame_JambWidthFreeNumeric) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q12_Frame_JambWidthFreeNumeric As Question

        ' Question 'Interior PVC "J" Trim 3/4"' (Q17_Frame_InteriorPVCJTrim34) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q17_Frame_InteriorPVCJTrim34 As Question
        Public QV17_Frame_InteriorPVCJTrim34Answer As String

        ' Question 'Interior Frame Material' (Q18_Frame_InteriorFrameMaterial) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q18_Frame_InteriorFrameMaterial As Question
        Public QV18_Frame_InteriorFrameMaterialAnswer As String

        ' Question 'Sill Type' (Q25_Frame_SillType) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q25_Frame_SillType As Question
        Public QV25_Frame_SillTypeAnswer As String

        ' Question 'Sill Finish' (Q26_Frame_SillFinish) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q26_Frame_SillFinish As Question
        Public QV26_Frame_SillFinishAnswer As String

        ' Question 'Brickmould or Nail Fin' (Q27_Frame_BrickmouldorNailFin) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q27_Frame_BrickmouldorNailFin As Question
        Public QV27_Frame_BrickmouldorNailFinAnswer As String

        ' Question 'Anodized Sill Extension' (Q28_Frame_AnodizedSillExtension) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q28_Frame_AnodizedSillExtension As Question
        Public QV28_Frame_AnodizedSillExtensionAnswer As String

        ' Question 'Jamb Width' (Q29_Frame_JambWidth) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q29_Frame_JambWidth As Question
        Public QV29_Frame_JambWidthAnswer As String

        ' Question 'Other Jamb Extension Width' (Q30_Frame_OtherJambExtensionWidth) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q30_Frame_OtherJambExtensionWidth As Question
        Public QV30_Frame_OtherJambExtensionWidthAnswer As String

        ' Question 'Interior Jamb Extension Application Method' (Q31_Frame_InteriorJambExtensionApplicationMethod) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q31_Frame_InteriorJambExtensionApplicationMethod As Question
        Public QV31_Frame_InteriorJambExtensionApplicationMethodAnswer As String

        ' Question 'Custom Interior Jamb Extension Width(Free Numeric)' (Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question

        ' Question 'Luma Exterior Frame Extension' (Q36_Frame_LumaExteriorFrameExtension) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q36_Frame_LumaExteriorFrameExtension As Question
        Public QV36_Frame_LumaExteriorFrameExtensionAnswer As String

        ' Question 'Complete Door' (Q37_Frame_CompleteDoor) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q37_Frame_CompleteDoor As Question
        Public QV37_Frame_CompleteDoorAnswer As String

        ' Question 'Exterior Frame Material' (Q40_Frame_ExteriorFrameMaterial) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q40_Frame_ExteriorFrameMaterial As Question
        Public QV40_Frame_ExteriorFrameMaterialAnswer As String

        ' Question 'Luma Extension Material' (Q43_Frame_LumaExtensionMaterial) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q43_Frame_LumaExtensionMaterial As Question
        Public QV43_Frame_LumaExtensionMaterialAnswer As String

        ' Question 'Transom Frame Material' (Q66_Frame_TransomFrameMaterial) in Group 'Frame' (Group10_Frame) in Window.au3
        Public Q66_Frame_TransomFrameMaterial As Question
        Public QV66_Frame_TransomFrameMaterialAnswer As String

        ' Group 'Hardware' (Hardware) in Window.au3
        Public Group13_Hardware As QuestionGroup

        ' Question 'Lock/Type' (Q14_Hardware_LockType) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q14_Hardware_LockType As Question
        Public QV14_Hardware_LockTypeAnswer As String

        ' Question 'Keyed Option' (Q15_Hardware_KeyedOption) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q15_Hardware_KeyedOption As Question
        Public QV15_Hardware_KeyedOptionAnswer As String

        ' Question 'Lock Color' (Q16_Hardware_LockColor) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q16_Hardware_LockColor As Question
        Public QV16_Hardware_LockColorAnswer As String

        ' Question 'Security Bar' (Q23_Hardware_SecurityBar) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q23_Hardware_SecurityBar As Question
        Public QV23_Hardware_SecurityBarAnswer As String

        ' Question 'Footlock' (Q24_Hardware_Footlock) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q24_Hardware_Footlock As Question
        Public QV24_Hardware_FootlockAnswer As String

        ' Question 'Keyed Alike' (Q33_Hardware_KeyedAlike) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q33_Hardware_KeyedAlike As Question
        Public QV33_Hardware_KeyedAlikeAnswer As String

        ' Question 'Reinforced Meeting Sash' (Q42_Hardware_ReinforcedMeetingSash) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q42_Hardware_ReinforcedMeetingSash As Question
        Public QV42_Hardware_ReinforcedMeetingSashAnswer As String

        ' Question 'Sash Lock' (Q44_Hardware_SashLock) in Group 'Hardware' (Group13_Hardware) in Window.au3
        Public Q44_Hardware_SashLock As Question
        Public QV44_Hardware_SashLockAnswer As String

        ' Group 'Garden' (Garden) in Window.au3
        Public Group19_Garden As QuestionGroup

        ' Question 'Door Model' (Q20_Garden_DoorModel) in Group 'Garden' (Group19_Garden) in Window.au3
        Public Q20_Garden_DoorModel As Question
        Public QV20_Garden_DoorModelAnswer As String

        ' Group 'Base Color' (Base Color) in Window.au3
        Public Group21_BaseColor As QuestionGroup

        ' Question 'BaseColor' (Q22_BaseColor_BaseColor) in Group 'Base Color' (Group21_BaseColor) in Window.au3
        Public Q22_BaseColor_BaseColor As Question
        Public QV22_BaseColor_BaseColorAnswer As String

        ' Question 'Exterior Aluminum Base Color' (Q38_BaseColor_ExteriorAluminumBaseColor) in Group 'Base Color' (Group21_BaseColor) in Window.au3
        Public Q38_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV38_BaseColor_ExteriorAluminumBaseColorAnswer As String

        ' Question 'Interior Aluminum Base Color' (Q39_BaseColor_InteriorAluminumBaseColor) in Group 'Base Color' (Group21_BaseColor) in Window.au3
        Public Q39_BaseColor_InteriorAluminumBaseColor As Question
        Public QV39_BaseColor_InteriorAluminumBaseColorAnswer As String

        ' Group 'Screen' (Screen) in Window.au3
        Public Group34_Screen As QuestionGroup

        ' Question 'Screen Option' (Q35_Screen_ScreenOption) in Group 'Screen' (Group34_Screen) in Window.au3
        Public Q35_Screen_ScreenOption As Question
        Public QV35_Screen_ScreenOptionAnswer As String

        ' Question 'Screen Mesh' (Q41_Screen_ScreenMesh) in Group 'Screen' (Group34_Screen) in Window.au3
        Public Q41_Screen_ScreenMesh As Question
        Public QV41_Screen_ScreenMeshAnswer As String

        ' Group 'Color/Finish' (Color/Finish) in Window.au3
        Public Group47_ColorFinish As QuestionGroup

        ' Question 'Paint' (Q48_ColorFinish_Paint) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q48_ColorFinish_Paint As Question
        Public QV48_ColorFinish_PaintAnswer As String

        ' Question 'Interior Color' (Q49_ColorFinish_InteriorColor) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q49_ColorFinish_InteriorColor As Question
        Public QV49_ColorFinish_InteriorColorAnswer As String

        ' Question 'Exterior Color' (Q50_ColorFinish_ExteriorColor) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q50_ColorFinish_ExteriorColor As Question
        Public QV50_ColorFinish_ExteriorColorAnswer As String

        ' Question 'Paint Mortise Handle' (Q51_ColorFinish_PaintMortiseHandle) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q51_ColorFinish_PaintMortiseHandle As Question
        Public QV51_ColorFinish_PaintMortiseHandleAnswer As String

        ' Question 'Paint Color' (Q52_ColorFinish_PaintColor) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q52_ColorFinish_PaintColor As Question
        Public QV52_ColorFinish_PaintColorAnswer As String

        ' Question 'Paint Bellevue Mobile Sash Exterior' (Q59_ColorFinish_PaintBellevueMobileSashExterior) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q59_ColorFinish_PaintBellevueMobileSashExterior As Question
        Public QV59_ColorFinish_PaintBellevueMobileSashExteriorAnswer As String

        ' Question 'Exterior Paint Color' (Q68_ColorFinish_ExteriorPaintColor) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q68_ColorFinish_ExteriorPaintColor As Question
        Public QV68_ColorFinish_ExteriorPaintColorAnswer As String

        ' Question 'Interior Paint Color' (Q69_ColorFinish_InteriorPaintColor) in Group 'Color/Finish' (Group47_ColorFinish) in Window.au3
        Public Q69_ColorFinish_InteriorPaintColor As Question
        Public QV69_ColorFinish_InteriorPaintColorAnswer As String

        ' Group 'Door Panel ' (Door Panel ) in Window.au3
        Public Group62_DoorPanel As QuestionGroup

        ' Question 'Standard Glazing Type' (Q63_DoorPanel_StandardGlazingType) in Group 'Door Panel ' (Group62_DoorPanel) in Window.au3
        Public Q63_DoorPanel_StandardGlazingType As Question
        Public QV63_DoorPanel_StandardGlazingTypeAnswer As String

        ' Question 'Standard Glazing Method' (Q64_DoorPanel_StandardGlazingMethod) in Group 'Door Panel ' (Group62_DoorPanel) in Window.au3
        Public Q64_DoorPanel_StandardGlazingMethod As Question
        Public QV64_DoorPanel_StandardGlazingMethodAnswer As String

        ' Question 'Energetic Glass' (Q65_DoorPanel_EnergeticGlass) in Group 'Door Panel ' (Group62_DoorPanel) in Window.au3
        Public Q65_DoorPanel_EnergeticGlass As Question
        Public QV65_DoorPanel_EnergeticGlassAnswer As String

        ' Question 'Door Glass Family' (Q67_DoorPanel_DoorGlassFamily) in Group 'Door Panel ' (Group62_DoorPanel) in Window.au3
        Public Q67_DoorPanel_DoorGlassFamily As Question
        Public QV67_DoorPanel_DoorGlassFamilyAnswer As String

        ' Group 'Parts' (Parts) in Window.au3
        Public Group70_Parts As QuestionGroup

        ' Question 'Part Reason' (Q71_Parts_PartReason) in Group 'Parts' (Group70_Parts) in Window.au3
        Public Q71_Parts_PartReason As Question
        Public QV71_Parts_PartReasonAnswer As String

        ' Dimension 'Frame Height (Free)' (D3_FrameHeightFree) in Window.au3
        Public D3_FrameHeightFree As Dimension

        ' Dimension 'Frame Width (Free)' (D9_FrameWidthFree) in Window.au3
        Public D9_FrameWidthFree As Dimension

        ''' <summary>
        ''' This fills the non-question fields. Every value is a copy taken at this call, so
        ''' later edits to oWindow are not reflected until it runs again.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' If there is no window, every field below keeps its default: 0 for the numbers
            ' and enums, and Nothing for sPType and oGlassList.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iShape = oWindow.Shape
            iPType = oWindow.ProductType
            ' The base product type is kept separately from iPType. The two can differ, so
            ' code that needs one must not read the other.
            iBasePType = oWindow.BaseProductType
            sPType = oWindow.ProductType.ToString
            ' The grille pattern can come from this unit or from its parent.
            Dim oGPatternRef As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            ' If neither this unit nor its parent has a grille pattern, iGPI stays 0.
            If (oGPatternRef IsNot Nothing) Then
                iGPI = oGPatternRef.GPI
            End If
            ' The glass objects are requested last, after the scalar fields are set.
            ' oGlassList is passed in with whatever value it holds at this point.
            oWindow.GetGlassObjects(oGlassList, False, False)
        End Sub

        ''' <summary>
        ''' This resolves the Glass group questions. It tries the unit first, then the parent
        ''' for any question still missing, and only then reads the answers.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Without a window, nothing is looked up and all Glass fields stay Nothing.
            If oWindow Is Nothing Then Exit Sub
            ' If the unit has no Glass group, all four questions stay Nothing here. Each one
            ' then falls through to the parent lookup below.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If (Group1_Glass IsNot Nothing) Then
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q4_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                Q7_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                Q8_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If

            ' The parent is searched only for questions that the unit itself did not supply. A
            ' question on the unit always wins over the parent's question with the same name.
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' QG only receives the group that FindQuestion reports. Its value is never
                ' read afterwards, so one variable is reused for every lookup in this block.
                Dim QG As QuestionGroup = Nothing

                ' Each question is checked on its own. A unit that defines only some of the
                ' glass questions still inherits the rest from its parent.
                If Q2_Glass_GlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", QG, Q2_Glass_GlassType)
                End If

                If Q4_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", QG, Q4_Glass_GlazingMethod)
                End If

                If Q7_Glass_ExteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", QG, Q7_Glass_ExteriorPanelGlassType)
                End If

                If Q8_Glass_InteriorPanelGlassType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", QG, Q8_Glass_InteriorPanelGlassType)
                End If

            End If

            ' This step must come after the parent fallback, so that questions inherited from
            ' the parent also supply their answers. If a question is found in neither place,
            ' its answer string stays Nothing.
            If (Q2_Glass_GlassType IsNot Nothing) Then
                ' The answer is copied once, at this point. A later change to the question's
                ' answer is not seen here until this method runs again.
                QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            If (Q4_Glass_GlazingMethod IsNot Nothing) Then
                QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            If (Q7_Glass_ExteriorPanelGlassType IsNot Nothing) Then
                QV7_Glass_ExteriorPanelGlassTypeAnswer = Q7_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If (Q8_Glass_InteriorPanelGlassType IsNot Nothing) Then
                QV8_Glass_InteriorPanelGlassTypeAnswer = Q8_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' This resolves the Unit Type questions in the same three steps: the unit's own group,
        ''' the parent for any gaps, and then the answers.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group5_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Group5_UnitType IsNot Nothing) Then
                Q6_UnitType_OperatingPanelExteriorView = Group5_UnitType.Questions("Operating Panel (Exterior View)")
                Q45_UnitType_Assembly = Group5_UnitType.Questions("Assembly")
                Q46_UnitType_ProductBranding = Group5_UnitType.Questions("Product Branding")
                Q53_UnitType_SliderPanelSets = Group5_UnitType.Questions("Slider Panel Sets")
                Q61_UnitType_OperationVenting = Group5_UnitType.Questions("Operation / Venting")
                Q72_UnitType_TemplateRequired = Group5_UnitType.Questions("Template Required")
            End If

            ' The parent fallback applies question by question, as in InitQuestions1. A
            ' question found on the unit is never replaced by the parent's.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim QG As QuestionGroup = Nothing

                If Q6_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", QG, Q6_UnitType_OperatingPanelExteriorView)
                End If

                If Q45_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", QG, Q45_UnitType_Assembly)
                End If

                If Q46_UnitType_ProductBranding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", QG, Q46_UnitType_ProductBranding)
                End If

                If Q53_UnitType_SliderPanelSets Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", QG, Q53_UnitType_SliderPanelSets)
                End If

                If Q61_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", QG, Q61_UnitType_OperationVenting)
                End If

                If Q72_UnitType_TemplateRequired Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", QG, Q72_UnitType_TemplateRequired)
                End If

            End If

            ' This must run after the parent lookup, so that inherited Unit Type questions
            ' also supply their answers. A question found nowhere leaves its answer as
            ' Nothing.
            If (Q6_UnitType_OperatingPanelExteriorView IsNot Nothing) Then
                QV6_UnitType_OperatingPanelExteriorViewAnswer = Q6_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
            If (Q45_UnitType_Assembly IsNot Nothing) Then
                QV45_UnitType_AssemblyAnswer = Q45_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If (Q46_UnitType_ProductBranding IsNot Nothing) Then
                QV46_UnitType_ProductBrandingAnswer = Q46_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
            If (Q53_UnitType_SliderPanelSets IsNot Nothing) Then
                QV53_UnitType_SliderPanelSetsAnswer = Q53_UnitType_SliderPanelSets.CurrentAnswerBackendName
            End If
            If (Q61_UnitType_OperationVenting IsNot Nothing) Then
                QV61_UnitType_OperationVentingAnswer = Q61_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
            If (Q72_UnitType_TemplateRequired IsNot Nothing) Then
                QV72_UnitType_TemplateRequiredAnswer = Q72_UnitType_TemplateRequired.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' This resolves the Frame questions in the same three steps. Q12 and Q32 are read as
        ''' numbers, and all the others as answer names.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            ' If the Frame group is missing, every frame question depends on the parent lookup
            ' below. Without a parent, all of them stay Nothing and their numeric values stay
            ' 0.
            Group10_Frame = oWindow.QuestionGroups("Frame")
            If (Group10_Frame IsNot Nothing) Then
                Q11_Frame_BaseJambDepth = Group10_Frame.Questions("Base Jamb Depth")
                ' This uses the same key, "Jamb Width", as Q29 below, so both fields hold the
                ' question found under that name. Q12 is read as a number with
                ' CurrentFloatValue, and Q29 is read as an answer name with
                ' CurrentAnswerBackendName.
                Q12_Frame_JambWidthFreeNumeric = Group10_Frame.Questions("Jamb Width")
                ' The doubled quotes are Visual Basic escapes. The key actually looked up is
                ' Interior PVC "J" Trim 3/4", with a literal quote after J and after 3/4. The
                ' parent lookup below must use the same text.
                Q17_Frame_InteriorPVCJTrim34 = Group10_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
                Q18_Frame_InteriorFrameMaterial = Group10_Frame.Questions("Interior Frame Material")
                Q25_Frame_SillType = Group10_Frame.Questions("Sill Type")
                Q26_Frame_SillFinish = Group10_Frame.Questions("Sill Finish")
                Q27_Frame_BrickmouldorNailFin = Group10_Frame.Questions("Brickmould or Nail Fin")
                Q28_Frame_AnodizedSillExtension = Group10_Frame.Questions("Anodized Sill Extension")
                Q29_Frame_JambWidth = Group10_Frame.Questions("Jamb Width")
                Q30_Frame_OtherJambExtensionWidth = Group10_Frame.Questions("Other Jamb Extension Width")
                Q31_Frame_InteriorJambExtensionApplicationMethod = Group10_Frame.Questions("Interior Jamb Extension Application Method")
                Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group10_Frame.Questions("Custom Interior Jamb Extension Width")
                Q36_Frame_LumaExteriorFrameExtension = Group10_Frame.Questions("Luma Exterior Frame Extension")
                Q37_Frame_CompleteDoor = Group10_Frame.Questions("Complete Door")
                Q40_Frame_ExteriorFrameMaterial = Group10_Frame.Questions("Exterior Frame Material")
                Q43_Frame_LumaExtensionMaterial = Group10_Frame.Questions("Luma Extension Material")
                Q66_Frame_TransomFrameMaterial = Group10_Frame.Questions("Transom Frame Material")
            End If

            ' The parent is consulted only for frame questions still missing after the unit's
            ' own group was searched.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim QG As QuestionGroup = Nothing

                If Q11_Frame_BaseJambDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", QG, Q11_Frame_BaseJambDepth)
                End If

                If Q12_Frame_JambWidthFreeNumeric Is Nothing Then
                    ' This parent lookup also uses "Jamb Width", the same key as the Q29
                    ' lookup below. If the unit has no such question, both fields come from
                    ' the same parent search.
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", QG, Q12_Frame_JambWidthFreeNumeric)
                End If

                If Q17_Frame_InteriorPVCJTrim34 Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", QG, Q17_Frame_InteriorPVCJTrim34)
                End If

                If Q18_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", QG, Q18_Frame_InteriorFrameMaterial)
                End If

                If Q25_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", QG, Q25_Frame_SillType)
                End If

                If Q26_Frame_SillFinish Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", QG, Q26_Frame_SillFinish)
                End If

                If Q27_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", QG, Q27_Frame_BrickmouldorNailFin)
                End If

                If Q28_Frame_AnodizedSillExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", QG, Q28_Frame_AnodizedSillExtension)
                End If

                If Q29_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", QG, Q29_Frame_JambWidth)
                End If

                If Q30_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", QG, Q30_Frame_OtherJambExtensionWidth)
                End If

                If Q31_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", QG, Q31_Frame_InteriorJambExtensionApplicationMethod)
                End If

                If Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", QG, Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                End If

                If Q36_Frame_LumaExteriorFrameExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", QG, Q36_Frame_LumaExteriorFrameExtension)
                End If

                If Q37_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", QG, Q37_Frame_CompleteDoor)
                End If

                If Q40_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", QG, Q40_Frame_ExteriorFrameMaterial)
                End If

                If Q43_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", QG, Q43_Frame_LumaExtensionMaterial)
                End If

                If Q66_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", QG, Q66_Frame_TransomFrameMaterial)
                End If

            End If

            ' These reads come after both lookups. Each value is a snapshot and is refreshed
            ' only when this method runs again.
            If (Q11_Frame_BaseJambDepth IsNot Nothing) Then
                QV11_Frame_BaseJambDepthAnswer = Q11_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If (Q12_Frame_JambWidthFreeNumeric IsNot Nothing) Then
                ' If no Jamb Width question is found on the unit or its parent, this value
                ' stays 0. That looks the same as a real answer of zero.
                QV12_Frame_JambWidthFloatValue = Q12_Frame_JambWidthFreeNumeric.CurrentFloatValue
            End If
            If (Q17_Frame_InteriorPVCJTrim34 IsNot Nothing) Then
                QV17_Frame_InteriorPVCJTrim34Answer = Q17_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            End If
            If (Q18_Frame_InteriorFrameMaterial IsNot Nothing) Then
                QV18_Frame_InteriorFrameMaterialAnswer = Q18_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Q25_Frame_SillType IsNot Nothing) Then
                QV25_Frame_SillTypeAnswer = Q25_Frame_SillType.CurrentAnswerBackendName
            End If
            If (Q26_Frame_SillFinish IsNot Nothing) Then
                QV26_Frame_SillFinishAnswer = Q26_Frame_SillFinish.CurrentAnswerBackendName
            End If
            If (Q27_Frame_BrickmouldorNailFin IsNot Nothing) Then
                QV27_Frame_BrickmouldorNailFinAnswer = Q27_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If (Q28_Frame_AnodizedSillExtension IsNot Nothing) Then
                QV28_Frame_AnodizedSillExtensionAnswer = Q28_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
            If (Q29_Frame_JambWidth IsNot Nothing) Then
                QV29_Frame_JambWidthAnswer = Q29_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If (Q30_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                QV30_Frame_OtherJambExtensionWidthAnswer = Q30_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If (Q31_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing) Then
                QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = Q31_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
            If (Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric IsNot Nothing) Then
                ' If the question is absent, this stays 0, just like the jamb width value
                ' above. Pricing code cannot tell "not asked" from "answered zero" using this
                ' field alone.
                QV32_Frame_CustomInteriorJambExtensionWidthFloatValue = Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If
            If (Q36_Frame_LumaExteriorFrameExtension IsNot Nothing) Then
                QV36_Frame_LumaExteriorFrameExtensionAnswer = Q36_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
            End If
            If (Q37_Frame_CompleteDoor IsNot Nothing) Then
                QV37_Frame_CompleteDoorAnswer = Q37_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
            If (Q40_Frame_ExteriorFrameMaterial IsNot Nothing) Then
                QV40_Frame_ExteriorFrameMaterialAnswer = Q40_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Q43_Frame_LumaExtensionMaterial IsNot Nothing) Then
                QV43_Frame_LumaExtensionMaterialAnswer = Q43_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
            If (Q66_Frame_TransomFrameMaterial IsNot Nothing) Then
                QV66_Frame_TransomFrameMaterialAnswer = Q66_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

    End Class

End Class
