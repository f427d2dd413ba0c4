' Builds a per-unit cache of one window's product data and its "Unit Type" question answers, so
' the limitation checks can read plain fields instead of repeating lookups. InitOtherFields copies
' the series, product type, configuration, grille pattern index and glass objects from oWindow.
' InitQuestions1 finds the "Unit Type" questions in the window's own group or, when that group is
' absent, on the parent window. It then stores each found question's current backend answer name
' in its QV field. Both methods need oWindow assigned first and change nothing when it is Nothing.
Option Explicit On
Option Strict On

Imports System.Math
Imports WeltaRia.Interface
Imports System.Windows.Forms
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataLayer


Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

    Partial Private Class WindowInfo_LIM
        ''' <summary>
        ''' Per-unit cache read by the limitation checks. Each Qn field holds a question looked up
        ''' by name, and its QVn partner holds the answer read from it. Every field starts as
        ''' Nothing, zero or False (the sticky flags' CFNotSet True, the glass list empty), and keeps
        ''' that value when oWindow is Nothing, because both Init methods return early.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from oWindow.SeriesID by InitOtherFields and overwritten on every call that has a
        ''' window; stays 0 until then.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Product type of this unit as oWindow.ProductType reports it; iBasePType comes from a
        ''' separate property, BaseProductType, so the two can differ.
        ''' </summary>
        Public iPType As ProductTypes
        Public iBasePType As ProductTypes
        ''' <summary>
        ''' Copied from oWindow.ProductConfiguration in InitOtherFields, alongside the two product
        ''' types.
        ''' </summary>
        Public iPConf As ProductConfigurations
        ''' <summary>
        ''' Text form of the same ProductType value held in iPType. It comes from the enum's
        ''' ToString, so it holds the member name rather than the number.
        ''' </summary>
        Public sPType As String
        ''' <summary>
        ''' Grille pattern index from the pattern returned by GetGrillePatternFromThisOrParent. It
        ''' stays 0 when no pattern is returned, and a later call that finds none leaves the earlier
        ''' index in place.
        ''' </summary>
        Public iGPI As Integer
        ''' <summary>
        ''' Created with the object, so it is never Nothing, even when oWindow is Nothing.
        ''' InitOtherFields passes this same instance to oWindow.GetGlassObjects on every call, and
        ''' no shown code replaces it.
        ''' </summary>
        Public oGlassList As New GlassList

        'Sticky flags
        Public CFNotSet_IsEnglish As Boolean = True
        ''' <summary>
        ''' Each check has a pair of flags: the CFNotSet_ flag starts True and its CF_ partner
        ''' starts False. Neither Init method reads or changes any pair.
        ''' </summary>
        Public CF_IsEnglish As Boolean
        Public CFNotSet_IsFrench As Boolean = True
        Public CF_IsFrench As Boolean
        Public CFNotSet_IsSteelSlabVisible As Boolean = True
        Public CF_IsSteelSlabVisible As Boolean
        Public CFNotSet_ValidateCommodityOptions As Boolean = True
        Public CF_ValidateCommodityOptions As Boolean
        Public CFNotSet_ValidateBoxToBoxOptions As Boolean = True
        Public CF_ValidateBoxToBoxOptions As Boolean
        Public CFNotSet_ValidateCommercialSillVSJamb As Boolean = True
        Public CF_ValidateCommercialSillVSJamb As Boolean
        Public CFNotSet_IsJambDepthLessThanSillDepth As Boolean = True
        Public CF_IsJambDepthLessThanSillDepth As Boolean
        Public CFNotSet_HasAnyMulledDSSidelites As Boolean = True
        Public CF_HasAnyMulledDSSidelites As Boolean
        Public CFNotSet_HasWeldedPVCUnits As Boolean = True
        Public CF_HasWeldedPVCUnits As Boolean
        Public CFNotSet_ISUSACUSTOMER As Boolean = True
        Public CF_ISUSACUSTOMER As Boolean
        Public CFNotSet_ValidatePartSearchResults As Boolean = True
        Public CF_ValidatePartSearchResults As Boolean
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean
        Public CFNotSet_IsThisASeries1 As Boolean = True
        Public CF_IsThisASeries1 As Boolean
        Public CFNotSet_AnyPaintSetToColorMatch As Boolean = True
        Public CF_AnyPaintSetToColorMatch As Boolean

        'Question Groups
        Public Group2_UnitType As QuestionGroup

        'Questions
        Public Q3_UnitType_SlabMaterial As Question
        ''' <summary>
        ''' Each QV string is a copy of its question's CurrentAnswerBackendName taken when
        ''' InitQuestions1 ran. It is not refreshed when the answer later changes, only on the next
        ''' call, and a question that was not found leaves it Nothing.
        ''' </summary>
        Public QV3_UnitType_SlabMaterialAnswer As String
        Public Q20_UnitType_SwingOrientation As Question
        Public QV20_UnitType_SwingOrientationAnswer As String
        Public Q30_UnitType_UnitType As Question
        Public QV30_UnitType_UnitTypeAnswer As String
        Public Q31_UnitType_CommodityDoor As Question
        Public QV31_UnitType_CommodityDoorAnswer As String
        Public Q32_UnitType_DirectSetSideliteOptions As Question
        Public QV32_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q37_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        ''' <summary>
        ''' InitQuestions1 fills this field with the same name, "Mulling Construction Method", in
        ''' the same group as Q61, by both the direct and the parent route. It has no QV partner, so
        ''' that answer is stored only through Q61.
        ''' </summary>
        Public Q48_UnitType_MullingConstructionMethod As Question
        Public Q49_UnitType_FiberglassDoorTexture As Question
        Public QV49_UnitType_FiberglassDoorTextureAnswer As String
        Public Q51_UnitType_MastergrainFrame As Question
        Public QV51_UnitType_MastergrainFrameAnswer As String
        Public Q61_UnitType_MullingConstructionMethod As Question
        Public QV61_UnitType_MullingConstructionMethodAnswer As String
        Public Q63_UnitType_ConfigurationOperationVenting As Question
        Public QV63_UnitType_ConfigurationOperationVentingAnswer As String
        Public Q65_UnitType_OperationVenting As Question
        Public QV65_UnitType_OperationVentingAnswer As String
        Public Q107_UnitType_Assembly As Question
        Public QV107_UnitType_AssemblyAnswer As String
        Public Q108_UnitType_OperatingPanelExteriorView As Question
        Public QV108_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Q116_UnitType_TemplateRequired As Question
        Public QV116_UnitType_TemplateRequiredAnswer As String

        'Question Groups
        Public Group4_Hardware As QuestionGroup

        'Questions
        Public Q5_Hardware_HardwareType As Question
        ''' <summary>
        ''' InitQuestions1 fills only the Unit Type fields. This Hardware field and the other fields
        ''' below keep their starting values after it runs.
        ''' </summary>
        Public QV5_Hardware_HardwareTypeAnswer As String
        Public Q6_Hardware_HingeType As Question
        Public Q41_Hardware_BoreRequirements As Question
        Public QV41_Hardware_BoreRequirementsAnswer As String
        Public Q42_Hardware_SemiActivePanelBoreRequirements As Question
        Public QV42_Hardware_SemiActivePanelBoreRequirementsAnswer As String
        Public Q43_Hardware_CustomBoreHeightFreeNumeric As Question
        ''' <summary>
        ''' Free-numeric questions keep a Single in a FloatValue field instead of a backend name. It
        ''' starts at 0, so an answer never read and an entered 0 hold the same value.
        ''' </summary>
        Public QV43_Hardware_CustomBoreHeightFloatValue As Single
        Public Q44_Hardware_BoreHeight As Question
        Public QV44_Hardware_BoreHeightAnswer As String
        Public Q93_Hardware_SecurityBar As Question
        Public QV93_Hardware_SecurityBarAnswer As String
        Public Q94_Hardware_Footlock As Question
        Public QV94_Hardware_FootlockAnswer As String
        Public Q96_Hardware_LockType As Question
        Public QV96_Hardware_LockTypeAnswer As String
        Public Q97_Hardware_LockColor As Question
        Public QV97_Hardware_LockColorAnswer As String

        'Question Groups
        Public Group7_Frame As QuestionGroup

        'Questions
        Public Q8_Frame_FrameThickness As Question
        Public QV8_Frame_FrameThicknessAnswer As String
        Public Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric As Question
        Public QV18_Frame_CustomExteriorJambExtensionDepthFloatValue As Single
        Public Q19_Frame_CustomJambOverallWidth As Question
        Public Q21_Frame_ExteriorFrameMaterial As Question
        Public QV21_Frame_ExteriorFrameMaterialAnswer As String
        Public Q22_Frame_PVCMultipurposemoulding As Question
        Public QV22_Frame_PVCMultipurposemouldingAnswer As String
        Public Q25_Frame_SillExtendedtositbrickmould As Question
        Public QV25_Frame_SillExtendedtositbrickmouldAnswer As String
        Public Q26_Frame_BrickmouldorNailFin As Question
        Public QV26_Frame_BrickmouldorNailFinAnswer As String
        Public Q27_Frame_SillExtension As Question
        Public QV27_Frame_SillExtensionAnswer As String
        Public Q28_Frame_JambWidth As Question
        Public QV28_Frame_JambWidthAnswer As String
        Public Q29_Frame_SillDepth As Question
        Public QV29_Frame_SillDepthAnswer As String
        Public Q55_Frame_SillDepthFreeNumeric As Question
        ''' <summary>
        ''' Sill depth is kept in two forms: the chosen option name in QV29 and a free-numeric
        ''' Single here. The two are separate fields that no shown code links.
        ''' </summary>
        Public QV55_Frame_SillDepthFloatValue As Single
        Public Q56_Frame_SillType As Question
        Public QV56_Frame_SillTypeAnswer As String
        Public Q57_Frame_CustomJambOverallWidthFreeNumeric As Question
        Public QV57_Frame_CustomJambOverallWidthFloatValue As Single
        Public Q64_Frame_InteriorPostMaterial As Question
        Public QV64_Frame_InteriorPostMaterialAnswer As String
        Public Q71_Frame_WeatherstripColor As Question
        Public QV71_Frame_WeatherstripColorAnswer As String
        Public Q73_Frame_CustomInteriorJambExtensionWidth As Question
        Public Q85_Frame_SillwHornLengthtiptotipFreeNumeric As Question
        Public QV85_Frame_SillwHornLengthtiptotipFloatValue As Single
        Public Q86_Frame_SillHornLength As Question
        Public QV86_Frame_SillHornLengthAnswer As String
        Public Q98_Frame_OtherJambExtensionWidth As Question
        Public QV98_Frame_OtherJambExtensionWidthAnswer As String
        Public Q99_Frame_BaseJambDepthFreeNumeric As Question
        Public QV99_Frame_BaseJambDepthFloatValue As Single
        Public Q103_Frame_InteriorPVCJTrim34 As Question
        Public QV103_Frame_InteriorPVCJTrim34Answer As String
        Public Q104_Frame_InteriorFrameMaterial As Question
        Public QV104_Frame_InteriorFrameMaterialAnswer As String
        Public Q106_Frame_AnodizedSillExtension As Question
        Public Q110_Frame_TransomFrameMaterial As Question
        Public QV110_Frame_TransomFrameMaterialAnswer As String

        'Question Groups
        Public Group9_DoorPanel As QuestionGroup

        'Questions
        Public Q10_DoorPanel_DoorGlassFamily As Question
        Public QV10_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q11_DoorPanel_GlassMoulding As Question
        Public QV11_DoorPanel_GlassMouldingAnswer As String
        Public Q33_DoorPanel_PanelNeeded As Question
        Public QV33_DoorPanel_PanelNeededAnswer As String
        Public Q40_DoorPanel_SteelSlabStyle As Question
        Public QV40_DoorPanel_SteelSlabStyleAnswer As String
        Public Q45_DoorPanel_StandardGlazingMethod As Question
        Public QV45_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q66_DoorPanel_GlassSize As Question
        Public QV66_DoorPanel_GlassSizeAnswer As String
        Public Q67_DoorPanel_StandardGlazingType As Question
        Public QV67_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric As Question
        ''' <summary>
        ''' Custom glass width and height are Singles that start at 0, the same as any other
        ''' free-numeric value that has not been read.
        ''' </summary>
        Public QV68_DoorPanel_CustomDoorGlassSizeFloatValue As Single
        Public Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric As Question
        Public QV69_DoorPanel_CustomDoorGlassHeightFloatValue As Single

        'Question Groups
        Public Group12_SidelitePanel As QuestionGroup

        'Questions
        Public Q13_SidelitePanel_SideliteGlassFamily As Question
        Public QV13_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q14_SidelitePanel_SideliteGlassMoulding As Question
        Public QV14_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q34_SidelitePanel_SidelitePanelNeeded As Question
        Public QV34_SidelitePanel_SidelitePanelNeededAnswer As String
        Public Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric As Question
        Public QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue As Single
        Public Q62_SidelitePanel_SteelSideliteStyle As Question
        Public QV62_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q70_SidelitePanel_SideliteGlassSize As Question
        Public QV70_SidelitePanel_SideliteGlassSizeAnswer As String

        'Question Groups
        Public Group15_ColorFinish As QuestionGroup

        'Questions
        Public Q16_ColorFinish_Paint As Question
        Public QV16_ColorFinish_PaintAnswer As String
        Public Q50_ColorFinish_Stain As Question
        Public Q52_ColorFinish_Stainingmode As Question
        Public QV52_ColorFinish_StainingmodeAnswer As String
        Public Q53_ColorFinish_ExteriorFiberglassSlabPainting As Question
        Public QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String
        Public Q54_ColorFinish_InteriorFiberglassSlabPainting As Question
        Public QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String
        Public Q89_ColorFinish_ExteriorColor As Question
        Public QV89_ColorFinish_ExteriorColorAnswer As String
        Public Q117_ColorFinish_PaintColor As Question
        Public QV117_ColorFinish_PaintColorAnswer As String
        Public Q118_ColorFinish_PaintMortiseHandle As Question
        Public QV118_ColorFinish_PaintMortiseHandleAnswer As String

        'Question Groups
        Public Group23_Screen As QuestionGroup

        'Questions
        Public Q24_Screen_ScreenOption As Question
        Public QV24_Screen_ScreenOptionAnswer As String

        'Question Groups
        Public Group46_Glass As QuestionGroup

        'Questions
        Public Q47_Glass_GlassType As Question
        Public Q95_Glass_GlassType As Question
        Public QV95_Glass_GlassTypeAnswer As String
        Public Q100_Glass_InteriorPanelGlassType As Question
        Public QV100_Glass_InteriorPanelGlassTypeAnswer As String

        'Question Groups
        Public Group87_BaseColor As QuestionGroup

        'Questions
        Public Q88_BaseColor_BaseColor As Question
        Public QV88_BaseColor_BaseColorAnswer As String
        Public Q90_BaseColor_ExteriorAluminumBaseColor As Question
        Public Q91_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV91_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q92_BaseColor_InteriorAluminumBaseColor As Question
        Public QV92_BaseColor_InteriorAluminumBaseColorAnswer As String

        'Question Groups
        Public Group101_Garden As QuestionGroup

        'Questions
        Public Q102_Garden_DoorModel As Question
        Public QV102_Garden_DoorModelAnswer As String

        'Table Glasses
        Public GPQA As Glass

        'Table Questions
        Public Q111_GPQA_GrilleDivisionType As Question
        ''' <summary>
        ''' Questions on the GPQA glass table rather than on a window question group. The division
        ''' type is a backend name, and the two counts below are Singles.
        ''' </summary>
        Public QV111_GPQA_GrilleDivisionTypeAnswer As String
        Public Q112_GPQA_NumberWideFreeNumeric As Question
        ''' <summary>
        ''' As a Single, a count of 0 cannot be told apart from a count that was never read.
        ''' </summary>
        Public QV112_GPQA_NumberWideFloatValue As Single
        Public Q113_GPQA_NumberHighFreeNumeric As Question
        Public QV113_GPQA_NumberHighFloatValue As Single

        'Question Groups
        Public Group114_Parts As QuestionGroup

        'Questions
        Public Q115_Parts_SearchPart As Question

        'Dimensions
        Public D1_FrameHeightFree As Dimension
        ''' <summary>
        ''' Dimension values sit next to their Dimension objects. D38, D59 and D105 have no value
        ''' field, so only the object itself is kept for them.
        ''' </summary>
        Public DV1_FrameHeightValue As Single
        Public D35_PanelWidthFree As Dimension
        Public DV35_PanelWidthValue As Single
        Public D36_PanelHeightFree As Dimension
        Public DV36_PanelHeightValue As Single
        Public D38_FrameWidthFree As Dimension
        Public D58_CallHeightFree As Dimension
        Public DV58_CallHeightValue As Single
        Public D59_SlabHeightFree As Dimension
        Public D72_SideliteCallWidthFree As Dimension
        Public DV72_SideliteCallWidthValue As Single
        Public D84_FrameWidthFree As Dimension
        Public DV84_FrameWidthValue As Single
        Public D105_CallWidthFree As Dimension
        Public D109_CallHeight As Dimension
        ''' <summary>
        ''' Held as a String answer, unlike the other dimension values, which are Singles.
        ''' </summary>
        Public DV109_CallHeightAnswer As String

        'Run for all units flag
        Private m_bRan_AUS74 As Boolean
        ''' <summary>
        ''' Private ran/result pairs, one per numbered check. Both start False, and neither Init
        ''' method changes them.
        ''' </summary>
        Private m_bResult_AUS74 As Boolean
        Private m_bRan_AUS75 As Boolean
        Private m_bResult_AUS75 As Boolean
        Private m_bRan_AUS76 As Boolean
        Private m_bResult_AUS76 As Boolean
        Private m_bRan_AUS77 As Boolean
        Private m_bResult_AUS77 As Boolean
        Private m_bRan_AUS78 As Boolean
        Private m_bResult_AUS78 As Boolean
        Private m_bRan_AUS79 As Boolean
        Private m_bResult_AUS79 As Boolean
        Private m_bRan_AUS80 As Boolean
        Private m_bResult_AUS80 As Boolean
        Private m_bRan_AUS81 As Boolean
        Private m_bResult_AUS81 As Boolean
        Private m_bRan_AUS82 As Boolean
        Private m_bResult_AUS82 As Boolean
        Private m_bRan_AUS83 As Boolean
        Private m_bResult_AUS83 As Boolean

        ' Run for all units and subunits objects
        Private m_lAllUnitsSubunits As WindowList

        ''' <summary>
        ''' Copies the unit's product data and glass objects into the cache. Run it only after
        ''' oWindow is assigned; with oWindow Nothing it returns at once and every field keeps its
        ''' value. A repeat call overwrites the scalar fields but leaves iGPI alone when no pattern
        ''' is found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            iPConf = oWindow.ProductConfiguration
            sPType = oWindow.ProductType.ToString
            ' The pattern may belong to this unit or to its parent. When the call returns Nothing
            ' the assignment is skipped, so iGPI keeps its earlier value, which is 0 on a first
            ' call.
            Dim oGPQA As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            If Not oGPQA Is Nothing Then
                iGPI = oGPQA.GPI
            End If
            ' Fills the list created with the field, always with both flags passed as False.
            ' Because the same instance is used on every call, the list is never Nothing for the
            ' checks that read it.
            oWindow.GetGlassObjects(oGlassList, False, False)
        End Sub

        ''' <summary>
        ''' Finds the "Unit Type" questions, then stores their answers. It prefers the window's own
        ''' group and asks the parent window, one question at a time, only when that group is
        ''' absent. Answers are then read for every question found by either route.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' The group is looked up by its display name, so this text must match exactly.
            Group2_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            ' When the group exists, every Q field is reassigned from it, replacing values from an
            ' earlier call. The parent is not searched, even for a question this group lacks.
            If Not Group2_UnitType Is Nothing Then
                Q3_UnitType_SlabMaterial = Group2_UnitType.Questions.Item("Slab Material")
                Q20_UnitType_SwingOrientation = Group2_UnitType.Questions.Item("Swing Orientation")
                Q30_UnitType_UnitType = Group2_UnitType.Questions.Item("Unit Type")
                Q31_UnitType_CommodityDoor = Group2_UnitType.Questions.Item("Commodity Door")
                Q32_UnitType_DirectSetSideliteOptions = Group2_UnitType.Questions.Item("Direct Set Sidelite Options")
                ' This key has two spaces before "(Internal Only)". The parent fallback below uses
                ' the same text, so both lookups must keep it identical.
                Q37_UnitType_ShowAdditionalOptionsInternalOnly = Group2_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
                Q48_UnitType_MullingConstructionMethod = Group2_UnitType.Questions.Item("Mulling Construction Method")
                Q49_UnitType_FiberglassDoorTexture = Group2_UnitType.Questions.Item("Fiberglass Door Texture")
                Q51_UnitType_MastergrainFrame = Group2_UnitType.Questions.Item("Mastergrain Frame")
                Q61_UnitType_MullingConstructionMethod = Group2_UnitType.Questions.Item("Mulling Construction Method")
                Q63_UnitType_ConfigurationOperationVenting = Group2_UnitType.Questions.Item("Configuration Operation / Venting")
                Q65_UnitType_OperationVenting = Group2_UnitType.Questions.Item("Operation / Venting")
                Q107_UnitType_Assembly = Group2_UnitType.Questions.Item("Assembly")
                Q108_UnitType_OperatingPanelExteriorView = Group2_UnitType.Questions.Item("Operating Panel (Exterior View)")
                Q116_UnitType_TemplateRequired = Group2_UnitType.Questions.Item("Template Required")
            Else
                ' Fallback for a unit without its own Unit Type group. With no parent either,
                ' every question field keeps its current value, and no answer is read for fields
                ' still Nothing.
                If oWindow.ParentWindow IsNot Nothing Then
                    ' oQG is only a shared scratch target for the FindQuestion calls below. It is
                    ' not read after them.
                    Dim oQG As QuestionGroup = Nothing
                    ' The Is Nothing guard keeps a question cached by an earlier call and skips
                    ' searching the parent again for it. Only fields still Nothing are passed to
                    ' FindQuestion as the slot to fill.
                    If Q3_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oQG, Q3_UnitType_SlabMaterial)
                    If Q20_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oQG, Q20_UnitType_SwingOrientation)
                    If Q30_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQG, Q30_UnitType_UnitType)
                    If Q31_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oQG, Q31_UnitType_CommodityDoor)
                    If Q32_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQG, Q32_UnitType_DirectSetSideliteOptions)
                    If Q37_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQG, Q37_UnitType_ShowAdditionalOptionsInternalOnly)
                    If Q48_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQG, Q48_UnitType_MullingConstructionMethod)
                    If Q49_UnitType_FiberglassDoorTexture Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", oQG, Q49_UnitType_FiberglassDoorTexture)
                    If Q51_UnitType_MastergrainFrame Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", oQG, Q51_UnitType_MastergrainFrame)
                    If Q61_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQG, Q61_UnitType_MullingConstructionMethod)
                    If Q63_UnitType_ConfigurationOperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", oQG, Q63_UnitType_ConfigurationOperationVenting)
                    If Q65_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oQG, Q65_UnitType_OperationVenting)
                    If Q107_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQG, Q107_UnitType_Assembly)
                    If Q108_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q108_UnitType_OperatingPanelExteriorView)
                    If Q116_UnitType_TemplateRequired Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", oQG, Q116_UnitType_TemplateRequired)
                End If
            End If
            ' Each answer is read only when its question was found. For example, if Slab Material
            ' came from the parent, QV3 receives the parent's current backend answer name. If it
            ' was found nowhere, QV3 stays as it was, Nothing on a first call.
            If Not Q3_UnitType_SlabMaterial Is Nothing Then
                QV3_UnitType_SlabMaterialAnswer = Q3_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q20_UnitType_SwingOrientation Is Nothing Then
                QV20_UnitType_SwingOrientationAnswer = Q20_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
            If Not Q30_UnitType_UnitType Is Nothing Then
                QV30_UnitType_UnitTypeAnswer = Q30_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Q31_UnitType_CommodityDoor Is Nothing Then
                QV31_UnitType_CommodityDoorAnswer = Q31_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
            If Not Q32_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV32_UnitType_DirectSetSideliteOptionsAnswer = Q32_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Not Q37_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q37_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
            ' The step for Q48 is absent here. The Mulling Construction Method answer is read only
            ' through Q61, which was filled by the same lookup text.
            If Not Q49_UnitType_FiberglassDoorTexture Is Nothing Then
                QV49_UnitType_FiberglassDoorTextureAnswer = Q49_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
            End If
            If Not Q51_UnitType_MastergrainFrame Is Nothing Then
                QV51_UnitType_MastergrainFrameAnswer = Q51_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
            If Not Q61_UnitType_MullingConstructionMethod Is Nothing Then
                QV61_UnitType_MullingConstructionMethodAnswer = Q61_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If Not Q63_UnitType_ConfigurationOperationVenting Is Nothing Then
                QV63_UnitType_ConfigurationOperationVentingAnswer = Q63_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
            End If
            If Not Q65_UnitType_OperationVenting Is Nothing Then
                QV65_UnitType_OperationVentingAnswer = Q65_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
            If Not Q107_UnitType_Assembly Is Nothing Then
                QV107_UnitType_AssemblyAnswer = Q107_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Not Q108_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV108_UnitType_OperatingPanelExteriorViewAnswer = Q108_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
            ' This is the last Unit Type answer read. The Q and QV fields of the other question
            ' groups are not touched by this method.
            If Not Q116_UnitType_TemplateRequired Is Nothing Then
                QV116_UnitType_TemplateRequiredAnswer = Q116_UnitType_TemplateRequired.CurrentAnswerBackendName
            End If

        End Sub
    End Class

End Class
