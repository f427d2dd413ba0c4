' Caches one window's configuration answers, or one grille app's, as plain fields that
' bill-of-materials code can read without repeated lookups. Each info class is built from one
' window or grille app. Its constructor stores that object, then runs Init steps in a fixed order.
' The window steps find question groups and questions by display name, ask the parent window for
' any question the window itself lacks, and copy each found question's CurrentAnswerBackendName
' into a string field; the dimension steps copy the Frame Height value, leaving -1 when it is not
' found. Each Init step returns at once when its source object is Nothing, so a missing group,
' question or parent only leaves the matching fields at their defaults.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services
Imports ZALDETIA.Foundation.Utilities
Imports ZALDETIA.Foundation
Imports WeltaRia
Imports ZALDETIA.ObjectLibrary
Imports WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.Macros.BookrackPkUtilities

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Code"   ' NEW ARCHITECTURE

#Region " Fields at Window Level "

#Region " Generic Cached Data Classes "

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42353 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42353 ' Function doesn't return a value on all code paths
#End Region

    Partial Private Class WindowInfo_WNPIV267

        ''' <summary>
        ''' Fills the Color / Finish question and answer fields in three passes: look each question
        ''' up in this window's own group, ask the parent window for any still missing, then read
        ''' the answers. The answer pass must stay last so that questions found only on the parent
        ''' also get their answer cached. A new question has to be added to all three passes with
        ''' the same group and question strings.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            ' With no window there is nothing to look up, so every Color / Finish field keeps the
            ' value it already had.
            If oWindow Is Nothing Then Return
            ' The group is found by its exact display name. If this yields Nothing, the guard
            ' below skips every local question lookup and all sixteen questions are left to the
            ' parent fallback.
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Not Group4_ColorFinish Is Nothing Then
                ' Each question is matched by exact name within the group, and each Q field pairs
                ' with the QV field of the same number in the answer pass below.
                Q5_ColorFinish_PaintColor = Group4_ColorFinish.Questions("Paint Color")
                Q6_ColorFinish_ExteriorColor = Group4_ColorFinish.Questions("Exterior Color")
                Q7_ColorFinish_ExteriorFrameStopperColor = Group4_ColorFinish.Questions("Exterior Frame Stopper Color")
                Q8_ColorFinish_ExteriorFramePaintColors = Group4_ColorFinish.Questions("Exterior Frame Paint Colors")
                Q14_ColorFinish_Paint = Group4_ColorFinish.Questions("Paint")
                Q18_ColorFinish_FrameOptionsColor = Group4_ColorFinish.Questions("Frame Options Color")
                Q19_ColorFinish_ExteriorPaintColor = Group4_ColorFinish.Questions("Exterior Paint Color")
                Q20_ColorFinish_ScreenColor = Group4_ColorFinish.Questions("Screen Color")
                Q21_ColorFinish_Stain = Group4_ColorFinish.Questions("Stain")
                Q25_ColorFinish_ExteriorFiberglassSlabPainting = Group4_ColorFinish.Questions("Exterior Fiberglass Slab Painting")
                Q27_ColorFinish_InteriorFiberglassSlabPainting = Group4_ColorFinish.Questions("Interior Fiberglass Slab Painting")
                Q28_ColorFinish_ExteriorSlabStandardColor = Group4_ColorFinish.Questions("Exterior Slab Standard Color")
                Q29_ColorFinish_InteriorPaintColor = Group4_ColorFinish.Questions("Interior Paint Color")
                Q30_ColorFinish_InteriorColor = Group4_ColorFinish.Questions("Interior Color")
                Q31_ColorFinish_InteriorSlabColor = Group4_ColorFinish.Questions("Interior Slab Color")
                Q40_ColorFinish_PaintBellevueMobileSashExterior = Group4_ColorFinish.Questions("Paint Bellevue Mobile Sash Exterior")
                Q49_ColorFinish_PaintMortiseHandle = Group4_ColorFinish.Questions("Paint Mortise Handle")
            End If
            ' Parent fallback. It runs only when this window has a parent, and only for questions
            ' the local group did not supply, so a question found on this window is never replaced
            ' by the parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch holder for the group argument of FindQuestion. Every call in this block
                ' shares it and nothing reads it afterward.
                Dim tempGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_PaintColor Is Nothing Then
                    ' Uses the same group and question strings as the local lookup. The field
                    ' itself is passed in, and whatever it holds after the call is what the answer
                    ' pass reads. If it is still Nothing, no answer is cached for it.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", tempGroup, Q5_ColorFinish_PaintColor)
                End If
                If Q6_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", tempGroup, Q6_ColorFinish_ExteriorColor)
                End If
                If Q7_ColorFinish_ExteriorFrameStopperColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", tempGroup, Q7_ColorFinish_ExteriorFrameStopperColor)
                End If
                If Q8_ColorFinish_ExteriorFramePaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", tempGroup, Q8_ColorFinish_ExteriorFramePaintColors)
                End If
                If Q14_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", tempGroup, Q14_ColorFinish_Paint)
                End If
                If Q18_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", tempGroup, Q18_ColorFinish_FrameOptionsColor)
                End If
                If Q19_ColorFinish_ExteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", tempGroup, Q19_ColorFinish_ExteriorPaintColor)
                End If
                If Q20_ColorFinish_ScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", tempGroup, Q20_ColorFinish_ScreenColor)
                End If
                If Q21_ColorFinish_Stain Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", tempGroup, Q21_ColorFinish_Stain)
                End If
                If Q25_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", tempGroup, Q25_ColorFinish_ExteriorFiberglassSlabPainting)
                End If
                If Q27_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", tempGroup, Q27_ColorFinish_InteriorFiberglassSlabPainting)
                End If
                If Q28_ColorFinish_ExteriorSlabStandardColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", tempGroup, Q28_ColorFinish_ExteriorSlabStandardColor)
                End If
                If Q29_ColorFinish_InteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", tempGroup, Q29_ColorFinish_InteriorPaintColor)
                End If
                If Q30_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", tempGroup, Q30_ColorFinish_InteriorColor)
                End If
                If Q31_ColorFinish_InteriorSlabColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color", tempGroup, Q31_ColorFinish_InteriorSlabColor)
                End If
                If Q40_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", tempGroup, Q40_ColorFinish_PaintBellevueMobileSashExterior)
                End If
                If Q49_ColorFinish_PaintMortiseHandle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", tempGroup, Q49_ColorFinish_PaintMortiseHandle)
                End If
            End If
            ' Answer pass. Each non-null question's CurrentAnswerBackendName is read once here,
            ' and the QV field does not follow later changes to the question unless something
            ' assigns it again. A question that was never found leaves its QV field at its prior
            ' value.
            If Not Q5_ColorFinish_PaintColor Is Nothing Then
                QV5_ColorFinish_PaintColorAnswer = Q5_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Not Q6_ColorFinish_ExteriorColor Is Nothing Then
                QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Not Q7_ColorFinish_ExteriorFrameStopperColor Is Nothing Then
                QV7_ColorFinish_ExteriorFrameStopperColorAnswer = Q7_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
            End If
            If Not Q8_ColorFinish_ExteriorFramePaintColors Is Nothing Then
                QV8_ColorFinish_ExteriorFramePaintColorsAnswer = Q8_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
            End If
            If Not Q14_ColorFinish_Paint Is Nothing Then
                QV14_ColorFinish_PaintAnswer = Q14_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Not Q18_ColorFinish_FrameOptionsColor Is Nothing Then
                QV18_ColorFinish_FrameOptionsColorAnswer = Q18_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Not Q19_ColorFinish_ExteriorPaintColor Is Nothing Then
                QV19_ColorFinish_ExteriorPaintColorAnswer = Q19_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Not Q20_ColorFinish_ScreenColor Is Nothing Then
                QV20_ColorFinish_ScreenColorAnswer = Q20_ColorFinish_ScreenColor.CurrentAnswerBackendName
            End If
            If Not Q21_ColorFinish_Stain Is Nothing Then
                QV21_ColorFinish_StainAnswer = Q21_ColorFinish_Stain.CurrentAnswerBackendName
            End If
            If Not Q25_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then
                QV25_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q25_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
            End If
            If Not Q27_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then
                QV27_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q27_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName
            End If
            If Not Q28_ColorFinish_ExteriorSlabStandardColor Is Nothing Then
                QV28_ColorFinish_ExteriorSlabStandardColorAnswer = Q28_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
            End If
            If Not Q29_ColorFinish_InteriorPaintColor Is Nothing Then
                QV29_ColorFinish_InteriorPaintColorAnswer = Q29_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            End If
            If Not Q30_ColorFinish_InteriorColor Is Nothing Then
                QV30_ColorFinish_InteriorColorAnswer = Q30_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If Not Q31_ColorFinish_InteriorSlabColor Is Nothing Then
                QV31_ColorFinish_InteriorSlabColorAnswer = Q31_ColorFinish_InteriorSlabColor.CurrentAnswerBackendName
            End If
            If Not Q40_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then
                QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q40_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName
            End If
            If Not Q49_ColorFinish_PaintMortiseHandle Is Nothing Then
                QV49_ColorFinish_PaintMortiseHandleAnswer = Q49_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions2

        ''' <summary>
        ''' Applies the same three passes to the four Unit Type questions: local group lookup,
        ''' parent fallback for the gaps, then answer caching.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return
            ' If the Unit Type group is absent here, all four questions stay Nothing until the
            ' parent fallback.
            Group9_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group9_UnitType Is Nothing Then
                Q10_UnitType_MullingConstructionMethod = Group9_UnitType.Questions("Mulling Construction Method")
                Q22_UnitType_SlabMaterial = Group9_UnitType.Questions("Slab Material")
                Q26_UnitType_DirectSetSideliteOptions = Group9_UnitType.Questions("Direct Set Sidelite Options")
                Q41_UnitType_OperatingPanelExteriorView = Group9_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            ' As above, the parent is asked only for questions still Nothing after the local
            ' lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q10_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tempGroup, Q10_UnitType_MullingConstructionMethod)
                End If
                If Q22_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", tempGroup, Q22_UnitType_SlabMaterial)
                End If
                If Q26_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", tempGroup, Q26_UnitType_DirectSetSideliteOptions)
                End If
                If Q41_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tempGroup, Q41_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' Answers are read only after the fallback, so Unit Type questions supplied by the
            ' parent are included.
            If Not Q10_UnitType_MullingConstructionMethod Is Nothing Then
                QV10_UnitType_MullingConstructionMethodAnswer = Q10_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If Not Q22_UnitType_SlabMaterial Is Nothing Then
                QV22_UnitType_SlabMaterialAnswer = Q22_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q26_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV26_UnitType_DirectSetSideliteOptionsAnswer = Q26_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Not Q41_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV41_UnitType_OperatingPanelExteriorViewAnswer = Q41_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions3

        ''' <summary>
        ''' Base Color step. The group and one of its questions are both named Base Color, so in the
        ''' fallback calls the first string is the group and the second the question, even though
        ''' they match.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions4()
            ' Returns with both Base Color fields untouched when there is no window.
            If oWindow Is Nothing Then Return
            Group15_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group15_BaseColor Is Nothing Then
                ' This lookup searches the already-found Base Color group for a question of the
                ' same name.
                Q16_BaseColor_BaseColor = Group15_BaseColor.Questions("Base Color")
                Q17_BaseColor_ExteriorAluminumBaseColor = Group15_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q16_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tempGroup, Q16_BaseColor_BaseColor)
                End If
                If Q17_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tempGroup, Q17_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If
            If Not Q16_BaseColor_BaseColor Is Nothing Then
                QV16_BaseColor_BaseColorAnswer = Q16_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Not Q17_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV17_BaseColor_ExteriorAluminumBaseColorAnswer = Q17_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions4

        ''' <summary>
        ''' Door Panel step, running the same local, parent and answer passes over four questions.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then Return
            Group23_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' When the Door Panel group is found, all four questions are looked up in it. Any that
            ' come back Nothing are retried on the parent below.
            If Not Group23_DoorPanel Is Nothing Then
                Q24_DoorPanel_DecorativeShelf = Group23_DoorPanel.Questions("Decorative Shelf")
                Q35_DoorPanel_DynastieMouldingInstallation = Group23_DoorPanel.Questions("Dynastie Moulding Installation")
                Q38_DoorPanel_DoorGlassFamily = Group23_DoorPanel.Questions("Door Glass Family")
                Q39_DoorPanel_StandardGlazingMethod = Group23_DoorPanel.Questions("Standard Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q24_DoorPanel_DecorativeShelf Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Decorative Shelf", tempGroup, Q24_DoorPanel_DecorativeShelf)
                End If
                If Q35_DoorPanel_DynastieMouldingInstallation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Dynastie Moulding Installation", tempGroup, Q35_DoorPanel_DynastieMouldingInstallation)
                End If
                If Q38_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tempGroup, Q38_DoorPanel_DoorGlassFamily)
                End If
                If Q39_DoorPanel_StandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", tempGroup, Q39_DoorPanel_StandardGlazingMethod)
                End If
            End If
            If Not Q24_DoorPanel_DecorativeShelf Is Nothing Then
                QV24_DoorPanel_DecorativeShelfAnswer = Q24_DoorPanel_DecorativeShelf.CurrentAnswerBackendName
            End If
            If Not Q35_DoorPanel_DynastieMouldingInstallation Is Nothing Then
                QV35_DoorPanel_DynastieMouldingInstallationAnswer = Q35_DoorPanel_DynastieMouldingInstallation.CurrentAnswerBackendName
            End If
            If Not Q38_DoorPanel_DoorGlassFamily Is Nothing Then
                QV38_DoorPanel_DoorGlassFamilyAnswer = Q38_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q39_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV39_DoorPanel_StandardGlazingMethodAnswer = Q39_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions5

        ''' <summary>
        ''' Sidelite Panel step with a single question. It uses the same group, fallback and answer
        ''' passes as the larger steps.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then Return
            Group36_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group36_SidelitePanel Is Nothing Then
                Q37_SidelitePanel_SideliteDynastieMouldingInstallationOption = Group36_SidelitePanel.Questions("Sidelite Dynastie Moulding Installation Option")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q37_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Dynastie Moulding Installation Option", tempGroup, Q37_SidelitePanel_SideliteDynastieMouldingInstallationOption)
                End If
            End If
            If Not Q37_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing Then
                QV37_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = Q37_SidelitePanel_SideliteDynastieMouldingInstallationOption.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions6

        ''' <summary>
        ''' Screen step with a single question, same three passes.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions7()
            If oWindow Is Nothing Then Return
            Group43_Screen = oWindow.QuestionGroups("Screen")
            If Not Group43_Screen Is Nothing Then
                ' The question name ends in a trailing space and is matched exactly. The fallback
                ' call below uses the identical string, so changing one without the other would
                ' make the local and parent lookups disagree.
                Q44_Screen_SliderScreenColor = Group43_Screen.Questions("Slider Screen Color ")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q44_Screen_SliderScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", tempGroup, Q44_Screen_SliderScreenColor)
                End If
            End If
            If Not Q44_Screen_SliderScreenColor Is Nothing Then
                QV44_Screen_SliderScreenColorAnswer = Q44_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions7

        ''' <summary>
        ''' Hardware step, covering the lock and handle questions with the same local, parent and
        ''' answer passes.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions8()
            If oWindow Is Nothing Then Return
            ' If no Hardware group exists on this window, all five questions rely on the parent
            ' fallback.
            Group46_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group46_Hardware Is Nothing Then
                Q47_Hardware_LockColor = Group46_Hardware.Questions("Lock Color")
                Q48_Hardware_LockType = Group46_Hardware.Questions("Lock Type")
                Q50_Hardware_KeyedOption = Group46_Hardware.Questions("Keyed Option")
                Q52_Hardware_LumaExteriorHandleColor = Group46_Hardware.Questions("Luma Exterior Handle Color")
                Q53_Hardware_LumaInteriorHandleColor = Group46_Hardware.Questions("Luma Interior Handle Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q47_Hardware_LockColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", tempGroup, Q47_Hardware_LockColor)
                End If
                If Q48_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", tempGroup, Q48_Hardware_LockType)
                End If
                If Q50_Hardware_KeyedOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", tempGroup, Q50_Hardware_KeyedOption)
                End If
                If Q52_Hardware_LumaExteriorHandleColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", tempGroup, Q52_Hardware_LumaExteriorHandleColor)
                End If
                If Q53_Hardware_LumaInteriorHandleColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", tempGroup, Q53_Hardware_LumaInteriorHandleColor)
                End If
            End If
            If Not Q47_Hardware_LockColor Is Nothing Then
                QV47_Hardware_LockColorAnswer = Q47_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If Not Q48_Hardware_LockType Is Nothing Then
                QV48_Hardware_LockTypeAnswer = Q48_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Not Q50_Hardware_KeyedOption Is Nothing Then
                QV50_Hardware_KeyedOptionAnswer = Q50_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
            If Not Q52_Hardware_LumaExteriorHandleColor Is Nothing Then
                QV52_Hardware_LumaExteriorHandleColorAnswer = Q52_Hardware_LumaExteriorHandleColor.CurrentAnswerBackendName
            End If
            If Not Q53_Hardware_LumaInteriorHandleColor Is Nothing Then
                QV53_Hardware_LumaInteriorHandleColorAnswer = Q53_Hardware_LumaInteriorHandleColor.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions8

        ''' <summary>
        ''' Reads the Frame Height dimension from this window only; unlike the question steps, it
        ''' has no parent fallback. The -1 set in the constructor stays in DV54 when the dimension
        ''' is not found, so -1 marks a frame height that was not read here.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Return
            ' The field is passed to FindDimension directly, and the null check below decides
            ' whether a value is copied.
            oWindow.FindDimension("Frame Height", D54_FrameHeightFree)
            If Not D54_FrameHeightFree Is Nothing Then
                ' The value is copied once at construction, as with the answers.
                DV54_FrameHeightValue = D54_FrameHeightFree.Value
            End If
        End Sub      'InitDimensions

        ''' <summary>
        ''' Builds the cached view of one window. All flags and defaults are set first. The window
        ''' is stored before the Init calls because each one returns immediately when oWindow is
        ''' Nothing. The Init steps then run in a fixed order: other fields, the eight question
        ''' steps, then dimensions. Passing Nothing makes the question and dimension steps return
        ''' without reading anything, leaving DV54 at -1.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' iPType is cleared first, and none of the question or dimension steps set it again.
            iPType = Nothing
            ' Each CFNotSet flag starts True here, and the question and dimension steps do not
            ' change them.
            CFNotSet_AcI493Cfx = True
            CFNotSet_AcI494Cfx = True
            CFNotSet_AcI495Cfx = True
            CFNotSet_AcI496Cfx = True
            CFNotSet_AcI439Cfx = True
            CFNotSet_AcI532Cdsw = True
            CFNotSet_AcI532Cwds = True
            CFNotSet_DoesAssemblyNameContainExteriorRow = True
            CFNotSet_DoesAssemblyNameContainInteriorRow = True
            CFNotSet_AcI631Cmo = True
            CFNotSet_AcI819Cms = True
            CFNotSet_AcI820Cms = True
            CFNotSet_HasPaintedOverride = True
            CFNotSet_IsMainUnitSeriesID19 = True
            CFNotSet_IsMainUnitSeriesID24 = True
            ' Frame height sentinel. It is set before InitDimensions so it survives when no Frame
            ' Height dimension exists; the F suffix makes the literal a Single.
            DV54_FrameHeightValue = -1.0F
            ' Me is needed because the parameter has the same name as the field. Without it, the
            ' assignment would target the parameter, the field would stay Nothing, and every Init
            ' step would return early.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitQuestions7()
            InitQuestions8()
            ' InitDimensions runs last and reads only the dimension, not any question field, so
            ' moving it would not change the question results.
            InitDimensions()
        End Sub

    End Class      ' WindowInfo_WNPIV267

    ''' <summary>
    ''' Per-grille-app cache holding the grille app, its GAI number and three painting questions
    ''' with their answers. Unlike the window classes, it reads questions straight from the grille
    ''' app, with no group and no parent fallback.
    ''' </summary>
    Private Class GrilleAppInfo_WNPIV267
        Public ga As AGrilleApp
        ''' <summary>
        ''' Copied from ga.GAI at construction, and left at 0 when ga is Nothing.
        ''' </summary>
        Public iGAI As Integer
        ''' <summary>
        ''' Each Q field holds the question object, and the following QV field holds that question's
        ''' backend answer name, read once at construction. When a lookup yields Nothing, the
        ''' matching QV field stays Nothing.
        ''' </summary>
        Public Q32_ga_PaintGrilles As [Question]
        Public QV32_ga_PaintGrillesAnswer As String
        Public Q33_ga_Paintedgrillconfiguration As [Question]
        Public QV33_ga_PaintedgrillconfigurationAnswer As String
        Public Q34_ga_PaintedColor As [Question]
        Public QV34_ga_PaintedColorAnswer As String
        ''' <summary>
        ''' Returns without touching iGAI when there is no grille app.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub       'InitOtherFields

        ''' <summary>
        ''' Looks up the three questions by exact name on the grille app itself, then caches answers
        ''' only for those found. The names are case-sensitive strings as written, including the
        ''' lowercase one.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then Return
            Q32_ga_PaintGrilles = ga.Questions("Paint Grilles")
            Q33_ga_Paintedgrillconfiguration = ga.Questions("Painted grill configuration")
            Q34_ga_PaintedColor = ga.Questions("Painted Color")
            ' Answers are guarded one by one, so a single missing question does not stop the
            ' others from being cached.
            If Not Q32_ga_PaintGrilles Is Nothing Then
                QV32_ga_PaintGrillesAnswer = Q32_ga_PaintGrilles.CurrentAnswerBackendName
            End If
            If Not Q33_ga_Paintedgrillconfiguration Is Nothing Then
                QV33_ga_PaintedgrillconfigurationAnswer = Q33_ga_Paintedgrillconfiguration.CurrentAnswerBackendName
            End If
            If Not Q34_ga_PaintedColor Is Nothing Then
                QV34_ga_PaintedColorAnswer = Q34_ga_PaintedColor.CurrentAnswerBackendName
            End If
        End Sub       'InitQuestions1

        ''' <summary>
        ''' Stores the grille app before the Init calls, because both return at once when ga is
        ''' Nothing. InitOtherFields runs first, though neither step uses the other's result.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class      ' GrilleAppInfo_WNPIV267

    ''' <summary>
    ''' Smaller window cache holding the series ID, the Base Color question and its answer, and the
    ''' Frame Height dimension. It uses the same sequence as WindowInfo_WNPIV267 (local lookup,
    ''' parent fallback, then answer caching), but has its own fields and no flag state.
    ''' </summary>
    Private Class WindowInfo_WNPIV975

        ' Window
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's SeriesID at construction, and left at 0 for a Nothing window.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Set from the window's own groups. When it is Nothing, the Base Color question is sought
        ''' on the parent instead.
        ''' </summary>
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As [Question]
        Public QV2_BaseColor_BaseColorAnswer As String
        ''' <summary>
        ''' Holds the Frame Height dimension object when one is found, and otherwise stays Nothing.
        ''' </summary>
        Public D3_FrameHeightFree As Dimension
        ''' <summary>
        ''' The field initializer sets the -1 sentinel before the constructor body runs, so a window
        ''' without a Frame Height dimension leaves it at -1.
        ''' </summary>
        Public DV3_FrameHeightValue As Single = -1.0

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub       'InitOtherFields

        ''' <summary>
        ''' Base Color step. The parent window is searched only when the local group or its question
        ''' came back Nothing, and the answer is read after that search.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If
            ' The fallback needs a parent. A window with neither a local Base Color question nor a
            ' parent ends with no cached answer.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tempGroup, Q2_BaseColor_BaseColor)
                End If
            End If
            If Not Q2_BaseColor_BaseColor Is Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions1

        ''' <summary>
        ''' Same as the other frame height step: no parent fallback, and the value is copied only
        ''' when the dimension is found.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Return
            oWindow.FindDimension("Frame Height", D3_FrameHeightFree)
            If Not D3_FrameHeightFree Is Nothing Then
                DV3_FrameHeightValue = D3_FrameHeightFree.Value
            End If
        End Sub      'InitDimensions

        ''' <summary>
        ''' Stores the window and runs the three Init steps. Each returns immediately when the
        ''' window is Nothing, leaving the series ID at 0 and the frame height at -1.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' This has to come first, because every Init step checks oWindow before doing
            ' anything.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub


    End Class      ' WindowInfo_WNPIV975
#End Region      ' Generated code executed at Window Level

#Region " Code Executed at Unit Level (Main Unit Only) "

    Partial Private Class WindowInfo_WNPIV904

        ' Window
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's SeriesID, and left at 0 when there is no window.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Frame group and its two questions. The paired QV strings hold their backend answers once
        ''' InitQuestions1 has run.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As [Question]
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Q3_Frame_LumaExtensionMaterial As [Question]
        Public QV3_Frame_LumaExtensionMaterialAnswer As String

        ''' <summary>
        ''' Returns without reading the series ID when oWindow has not been set.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub       'InitOtherFields

        ''' <summary>
        ''' Finds the two Frame questions on this window, asks the parent window for any that are
        ''' missing, then caches their answers. It returns at once unless oWindow is already set.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q3_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            ' The fallback only fills gaps, so a Frame question present on this window is never
            ' replaced by the parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tempGroup, Q2_Frame_BrickmouldorNailFin)
                End If
                If Q3_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", tempGroup, Q3_Frame_LumaExtensionMaterial)
                End If
            End If
            ' Answers are read after the fallback, so a question supplied by the parent also
            ' yields one.
            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_LumaExtensionMaterial Is Nothing Then
                QV3_Frame_LumaExtensionMaterialAnswer = Q3_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub      'InitQuestions1
    End Class      ' WindowInfo_WNPIV904
#End Region      ' Generated code executed at MainUnit Level

#End Region      ' Generated Code

End Class
