' Each instance of the nested class records one window for pricing. It holds values copied from
' the window and the question and dimension objects with their answers, and keeps two Boolean
' fields for each named condition. Each Question or Dimension field sits beside a field for its
' answer: a String for choice entries, or a Single for free numeric ones. The one method copies
' window-level properties from oWindow into plain fields, so oWindow must be assigned before that
' method runs. If oWindow is Nothing, the method changes nothing.
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

  Partial Friend Class WindowInfo_PB1

    ''' <summary>
    ''' Source of every value InitOtherFields copies. While this is Nothing, that method returns at
    ''' once and the copied fields keep their current values: 0, the zero enum member, or Nothing on
    ''' a new instance.
    ''' </summary>
    Public oWindow As WeltaRia.AWindow
    ''' <summary>
    ''' Set from oWindow.SeriesID by InitOtherFields and 0 until that call runs with a window
    ''' assigned.
    ''' </summary>
    Public iSeriesID As Integer
    ''' <summary>
    ''' Like iPType, iBasePType and iPConf below, this holds an enum value read from the window at
    ''' call time. Later changes to the window are not reflected until InitOtherFields runs again.
    ''' </summary>
    Public iShape As WeltaRia.WindowTypes
    Public iPType As WeltaRia.ProductTypes
    ''' <summary>
    ''' Filled from BaseProductType, a different window property from the ProductType read into
    ''' iPType, so the two fields are set independently.
    ''' </summary>
    Public iBasePType As WeltaRia.ProductTypes
    Public iPConf As WeltaRia.ProductConfigurations
    ''' <summary>
    ''' Text form of the product type; Nothing on a new instance until InitOtherFields sets it.
    ''' </summary>
    Public sPType As String
    ''' <summary>
    ''' Taken from the grille pattern found for the window. When no pattern is found it keeps its
    ''' earlier value, which is 0 on a new instance.
    ''' </summary>
    Public iGPI As Integer
    ''' <summary>
    ''' Each named condition from here to Group2_DoorPanel is stored as two Boolean fields, a
    ''' CFNotSet_ field and a CF_ field with the same suffix. With no initializer, both start False
    ''' on a new instance. There are 19 such pairs.
    ''' </summary>
    Public CFNotSet_IsUsingFullPanel As Boolean
    Public CF_IsUsingFullPanel As Boolean
    ''' <summary>
    ''' Five slab call-width conditions exist (42, 28, 30, 12 and 14), each its own pair. A check
    ''' for one width reads only that width's pair, and adding a width means adding a new pair.
    ''' </summary>
    Public CFNotSet_IsSlabCallWidth42 As Boolean
    Public CF_IsSlabCallWidth42 As Boolean
    Public CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean
    Public CF_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean
    Public CFNotSet_AllQAnsweredQG_DoorPanel As Boolean
    Public CF_AllQAnsweredQG_DoorPanel As Boolean
    Public CFNotSet_IsPModNotDefined_GlassMoulding As Boolean
    Public CF_IsPModNotDefined_GlassMoulding As Boolean
    Public CFNotSet_AllQAnsweredQG_SidelitePanel As Boolean
    Public CF_AllQAnsweredQG_SidelitePanel As Boolean
    Public CFNotSet_IsPModNotDefined_AluminumGlassMoulding As Boolean
    Public CF_IsPModNotDefined_AluminumGlassMoulding As Boolean
    Public CFNotSet_IsSlabStock As Boolean
    Public CF_IsSlabStock As Boolean
    Public CFNotSet_IsSlabCallWidth28 As Boolean
    Public CF_IsSlabCallWidth28 As Boolean
    Public CFNotSet_IsSlabCallWidth30 As Boolean
    Public CF_IsSlabCallWidth30 As Boolean
    Public CFNotSet_IsSlabCallWidth12 As Boolean
    Public CF_IsSlabCallWidth12 As Boolean
    Public CFNotSet_IsSlabCallWidth14 As Boolean
    Public CF_IsSlabCallWidth14 As Boolean
    ''' <summary>
    ''' The two fields of a pair are separate variables. Assigning a CF_ field leaves its CFNotSet_
    ''' partner unchanged, so each must be assigned on its own.
    ''' </summary>
    Public CFNotSet_IsProductOneColor_Slab_CompareEI As Boolean
    Public CF_IsProductOneColor_Slab_CompareEI As Boolean
    Public CFNotSet_IsPModNotDefined_LitePrice As Boolean
    Public CF_IsPModNotDefined_LitePrice As Boolean
    Public CFNotSet_Has3SophisticaOptions As Boolean
    Public CF_Has3SophisticaOptions As Boolean
    Public CFNotSet_IsClientGroupN1285 As Boolean
    Public CF_IsClientGroupN1285 As Boolean
    Public CFNotSet_IsClientIDA8000 As Boolean
    Public CF_IsClientIDA8000 As Boolean
    Public CFNotSet_IsClientIDA2040 As Boolean
    Public CF_IsClientIDA2040 As Boolean
    Public CFNotSet_IsClientIDV1047 As Boolean
    Public CF_IsClientIDV1047 As Boolean
    ''' <summary>
    ''' Each QuestionGroup field is followed by the questions of that group. Every Qn_ question
    ''' field has a QVn_ field with the same number next to it that holds its answer.
    ''' </summary>
    Public Group2_DoorPanel As WeltaRia.QuestionGroup
    ''' <summary>
    ''' The number in a name is an identifier, not a position: this group jumps from Q3 to Q35 and
    ''' later from Q82 to Q140.
    ''' </summary>
    Public Q3_DoorPanel_CustomSlabMadeToOrder As WeltaRia.Question
    Public QV3_DoorPanel_CustomSlabMadeToOrderAnswer As String
    Public Q35_DoorPanel_SteelSlabStyle As WeltaRia.Question
    Public QV35_DoorPanel_SteelSlabStyleAnswer As String
    Public Q36_DoorPanel_ExecutivePanel As WeltaRia.Question
    Public QV36_DoorPanel_ExecutivePanelAnswer As String
    Public Q37_DoorPanel_GlassMoulding As WeltaRia.Question
    Public QV37_DoorPanel_GlassMouldingAnswer As String
    Public Q43_DoorPanel_DynastieMouldingInstallation As WeltaRia.Question
    Public QV43_DoorPanel_DynastieMouldingInstallationAnswer As String
    ''' <summary>
    ''' Quantity answers such as QV59 here, QV60, QV90, QV93 and QV138 are stored as strings, so
    ''' arithmetic on them needs a conversion from text first.
    ''' </summary>
    Public Q49_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV49_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q51_DoorPanel_StandardGlazingMethod As WeltaRia.Question
    Public QV51_DoorPanel_StandardGlazingMethodAnswer As String
    Public Q52_DoorPanel_StandardGlazingType As WeltaRia.Question
    Public QV52_DoorPanel_StandardGlazingTypeAnswer As String
    Public Q53_DoorPanel_GlassSize As WeltaRia.Question
    Public QV53_DoorPanel_GlassSizeAnswer As String
    Public Q54_DoorPanel_EnergeticGlass As WeltaRia.Question
    Public QV54_DoorPanel_EnergeticGlassAnswer As String
    Public Q59_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV59_DoorPanel_GlassQuantityAnswer As String
    Public Q69_DoorPanel_CustomGlassCutOutLocation As WeltaRia.Question
    Public QV69_DoorPanel_CustomGlassCutOutLocationAnswer As String
    Public Q77_DoorPanel_EdgeCapand18lockblock As WeltaRia.Question
    Public QV77_DoorPanel_EdgeCapand18lockblockAnswer As String
    Public Q79_DoorPanel_DecorativeShelf As WeltaRia.Question
    Public QV79_DoorPanel_DecorativeShelfAnswer As String
    Public Q80_DoorPanel_FiberglassSlabStyle As WeltaRia.Question
    Public QV80_DoorPanel_FiberglassSlabStyleAnswer As String
    Public Q81_DoorPanel_FiberglassSlabTexture As WeltaRia.Question
    Public QV81_DoorPanel_FiberglassSlabTextureAnswer As String
    Public Q82_DoorPanel_FiberglassSlabManufacturer As WeltaRia.Question
    Public QV82_DoorPanel_FiberglassSlabManufacturerAnswer As String
    Public Q140_DoorPanel_PrestigeMouldingStyle As WeltaRia.Question
    Public QV140_DoorPanel_PrestigeMouldingStyleAnswer As String
    Public Q142_DoorPanel_PrestigeMouldingInstallation As WeltaRia.Question
    Public QV142_DoorPanel_PrestigeMouldingInstallationAnswer As String
    Public Q155_DoorPanel_CamingOptions As WeltaRia.Question
    Public QV155_DoorPanel_CamingOptionsAnswer As String
    Public Q161_DoorPanel_ReinforcementBar As WeltaRia.Question
    Public QV161_DoorPanel_ReinforcementBarAnswer As String
    ''' <summary>
    ''' Same layout as the door panel group, with most question names carrying a Sidelite prefix.
    ''' </summary>
    Public Group4_SidelitePanel As WeltaRia.QuestionGroup
    Public Q5_SidelitePanel_SideliteCustomSlabMadeToOrder As WeltaRia.Question
    Public QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
    Public Q38_SidelitePanel_SteelSideliteStyle As WeltaRia.Question
    Public QV38_SidelitePanel_SteelSideliteStyleAnswer As String
    Public Q39_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
    Public QV39_SidelitePanel_SideliteExecutivePanelAnswer As String
    Public Q40_SidelitePanel_SideliteGlassMoulding As WeltaRia.Question
    Public QV40_SidelitePanel_SideliteGlassMouldingAnswer As String
    Public Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption As WeltaRia.Question
    Public QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer As String
    Public Q50_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
    Public QV50_SidelitePanel_SideliteGlassFamilyAnswer As String
    Public Q55_SidelitePanel_SideliteStandardGlazingType As WeltaRia.Question
    Public QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
    Public Q56_SidelitePanel_SideliteGlassSize As WeltaRia.Question
    Public QV56_SidelitePanel_SideliteGlassSizeAnswer As String
    Public Q57_SidelitePanel_SideliteEnergeticGlass As WeltaRia.Question
    Public QV57_SidelitePanel_SideliteEnergeticGlassAnswer As String
    Public Q58_SidelitePanel_SideliteStandardGlazingMethod As WeltaRia.Question
    Public QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
    Public Q60_SidelitePanel_SideliteGlassQuantity As WeltaRia.Question
    Public QV60_SidelitePanel_SideliteGlassQuantityAnswer As String
    Public Q61_SidelitePanel_SideliteStandardGlassStrength As WeltaRia.Question
    Public QV61_SidelitePanel_SideliteStandardGlassStrengthAnswer As String
    ''' <summary>
    ''' Free numeric questions break the string pattern. Q64 and Q65 in this group keep their values
    ''' in Single fields named FloatValue, so they hold a number, 0 until assigned, rather than
    ''' text.
    ''' </summary>
    Public Q64_SidelitePanel_SideliteCustomGlassSizeFreeNumeric As WeltaRia.Question
    Public QV64_SidelitePanel_SideliteCustomGlassSizeFloatValue As Single
    Public Q65_SidelitePanel_SideliteCustomGlassHeightFreeNumeric As WeltaRia.Question
    Public QV65_SidelitePanel_SideliteCustomGlassHeightFloatValue As Single
    Public Q70_SidelitePanel_SideliteCustomGlassCutOutLocation As WeltaRia.Question
    Public QV70_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer As String
    Public Q141_SidelitePanel_SidelitePrestigeMouldingStyle As WeltaRia.Question
    Public QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String
    Public Q143_SidelitePanel_SidelitePrestigeMouldingInstallation As WeltaRia.Question
    Public QV143_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer As String
    Public Q144_SidelitePanel_FiberglassSideliteTexture As WeltaRia.Question
    Public QV144_SidelitePanel_FiberglassSideliteTextureAnswer As String
    ''' <summary>
    ''' Unit type questions are all stored with String answers; none in this group uses a Single.
    ''' </summary>
    Public Group8_UnitType As WeltaRia.QuestionGroup
    Public Q9_UnitType_OperationVenting As WeltaRia.Question
    Public QV9_UnitType_OperationVentingAnswer As String
    Public Q11_UnitType_DirectSetSideliteOptions As WeltaRia.Question
    Public QV11_UnitType_DirectSetSideliteOptionsAnswer As String
    Public Q12_UnitType_ConfigurationOperationVenting As WeltaRia.Question
    Public QV12_UnitType_ConfigurationOperationVentingAnswer As String
    Public Q23_UnitType_SwingOrientation As WeltaRia.Question
    Public QV23_UnitType_SwingOrientationAnswer As String
    Public Q76_UnitType_FireRatedDoor As WeltaRia.Question
    Public QV76_UnitType_FireRatedDoorAnswer As String
    Public Q78_UnitType_SlabMaterial As WeltaRia.Question
    Public QV78_UnitType_SlabMaterialAnswer As String
    Public Q120_UnitType_MullingConstructionMethod As WeltaRia.Question
    Public QV120_UnitType_MullingConstructionMethodAnswer As String
    Public Q125_UnitType_CommodityDoor As WeltaRia.Question
    Public QV125_UnitType_CommodityDoorAnswer As String
    Public Q136_UnitType_FiberglassDoorManufacturer As WeltaRia.Question
    Public QV136_UnitType_FiberglassDoorManufacturerAnswer As String
    Public Q139_UnitType_MastergrainFrame As WeltaRia.Question
    Public QV139_UnitType_MastergrainFrameAnswer As String
    Public Q153_UnitType_AssembledSidelite As WeltaRia.Question
    Public QV153_UnitType_AssembledSideliteAnswer As String
    Public Q156_UnitType_UnitType As WeltaRia.Question
    Public QV156_UnitType_UnitTypeAnswer As String
    Public Q160_UnitType_FiberglassDoorTexture As WeltaRia.Question
    Public QV160_UnitType_FiberglassDoorTextureAnswer As String
    Public Q164_UnitType_TemplateRequired As WeltaRia.Question
    Public QV164_UnitType_TemplateRequiredAnswer As String
    ''' <summary>
    ''' The frame group has 26 questions. Four of them, Q19, Q26, Q27 and Q68, carry Single
    ''' FloatValue fields; the other 22 use String answers.
    ''' </summary>
    Public Group13_Frame As WeltaRia.QuestionGroup
    Public Q14_Frame_FrameThickness As WeltaRia.Question
    Public QV14_Frame_FrameThicknessAnswer As String
    Public Q15_Frame_PrepGrooveFrameforBrick As WeltaRia.Question
    Public QV15_Frame_PrepGrooveFrameforBrickAnswer As String
    Public Q16_Frame_PrepFrameforStormDoor As WeltaRia.Question
    Public QV16_Frame_PrepFrameforStormDoorAnswer As String
    Public Q17_Frame_JambWidth As WeltaRia.Question
    Public QV17_Frame_JambWidthAnswer As String
    Public Q18_Frame_InteriorFrameMaterial As WeltaRia.Question
    Public QV18_Frame_InteriorFrameMaterialAnswer As String
    ''' <summary>
    ''' Q19 and Q28 are separate fields with separate values, one numeric and one textual. Setting
    ''' one does not fill the other.
    ''' </summary>
    Public Q19_Frame_CustomInteriorJambExtensionWidthFreeNumeric As WeltaRia.Question
    Public QV19_Frame_CustomInteriorJambExtensionWidthFloatValue As Single
    Public Q20_Frame_BrickmouldorNailFin As WeltaRia.Question
    Public QV20_Frame_BrickmouldorNailFinAnswer As String
    Public Q21_Frame_PrepBrickmouldforStormDoor As WeltaRia.Question
    Public QV21_Frame_PrepBrickmouldforStormDoorAnswer As String
    Public Q22_Frame_PVCMultipurposemoulding As WeltaRia.Question
    Public QV22_Frame_PVCMultipurposemouldingAnswer As String
    Public Q24_Frame_PolyflexStrip As WeltaRia.Question
    Public QV24_Frame_PolyflexStripAnswer As String
    Public Q25_Frame_ExteriorFrameMaterial As WeltaRia.Question
    Public QV25_Frame_ExteriorFrameMaterialAnswer As String
    Public Q26_Frame_CustomExteriorJambExtensionDepthFreeNumeric As WeltaRia.Question
    Public QV26_Frame_CustomExteriorJambExtensionDepthFloatValue As Single
    Public Q27_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question
    Public QV27_Frame_CustomJambOverallWidthFloatValue As Single
    Public Q28_Frame_CustomExteriorJambExtensionWidth As WeltaRia.Question
    Public QV28_Frame_CustomExteriorJambExtensionWidthAnswer As String
    Public Q29_Frame_OtherJambExtensionWidth As WeltaRia.Question
    Public QV29_Frame_OtherJambExtensionWidthAnswer As String
    Public Q30_Frame_SillDepth As WeltaRia.Question
    Public QV30_Frame_SillDepthAnswer As String
    Public Q31_Frame_SillFinish As WeltaRia.Question
    Public QV31_Frame_SillFinishAnswer As String
    Public Q32_Frame_BaseJambDepth As WeltaRia.Question
    Public QV32_Frame_BaseJambDepthAnswer As String
    Public Q33_Frame_SillType As WeltaRia.Question
    Public QV33_Frame_SillTypeAnswer As String
    Public Q34_Frame_SillExtension As WeltaRia.Question
    Public QV34_Frame_SillExtensionAnswer As String
    ''' <summary>
    ''' Q68 is a free numeric field stored as a Single, next to the text answer QV32 for Q32. Both
    ''' are separate fields.
    ''' </summary>
    Public Q68_Frame_BaseJambDepthFreeNumeric As WeltaRia.Question
    Public QV68_Frame_BaseJambDepthFloatValue As Single
    Public Q98_Frame_PrepFrametoreceivekeepers As WeltaRia.Question
    Public QV98_Frame_PrepFrametoreceivekeepersAnswer As String
    Public Q154_Frame_TransomFrameMaterial As WeltaRia.Question
    Public QV154_Frame_TransomFrameMaterialAnswer As String
    Public Q157_Frame_BrickmouldInstallation As WeltaRia.Question
    Public QV157_Frame_BrickmouldInstallationAnswer As String
    Public Q158_Frame_BrickmouldSize As WeltaRia.Question
    Public QV158_Frame_BrickmouldSizeAnswer As String
    Public Q159_Frame_ThermalBreakColor As WeltaRia.Question
    Public QV159_Frame_ThermalBreakColorAnswer As String
    ''' <summary>
    ''' Every question in the color and finish group uses a String answer, so color choices are
    ''' compared as text.
    ''' </summary>
    Public Group41_ColorFinish As WeltaRia.QuestionGroup
    Public Q42_ColorFinish_Paint As WeltaRia.Question
    Public QV42_ColorFinish_PaintAnswer As String
    Public Q44_ColorFinish_ExteriorPaintColor As WeltaRia.Question
    Public QV44_ColorFinish_ExteriorPaintColorAnswer As String
    Public Q45_ColorFinish_ExteriorSlabStandardColor As WeltaRia.Question
    Public QV45_ColorFinish_ExteriorSlabStandardColorAnswer As String
    Public Q46_ColorFinish_InteriorPaintColor As WeltaRia.Question
    Public QV46_ColorFinish_InteriorPaintColorAnswer As String
    Public Q47_ColorFinish_InteriorSlabColor As WeltaRia.Question
    Public QV47_ColorFinish_InteriorSlabColorAnswer As String
    Public Q71_ColorFinish_ExteriorGlassMouldingPaintColors As WeltaRia.Question
    Public QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer As String
    Public Q72_ColorFinish_InteriorGlassMouldingPaintColors As WeltaRia.Question
    Public QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer As String
    Public Q110_ColorFinish_PaintColor As WeltaRia.Question
    Public QV110_ColorFinish_PaintColorAnswer As String
    Public Q111_ColorFinish_ScreenColor As WeltaRia.Question
    Public QV111_ColorFinish_ScreenColorAnswer As String
    Public Q112_ColorFinish_BrickmouldPaintColors As WeltaRia.Question
    Public QV112_ColorFinish_BrickmouldPaintColorsAnswer As String
    Public Q113_ColorFinish_ExteriorColor As WeltaRia.Question
    Public QV113_ColorFinish_ExteriorColorAnswer As String
    Public Q114_ColorFinish_InteriorColor As WeltaRia.Question
    Public QV114_ColorFinish_InteriorColorAnswer As String
    Public Q115_ColorFinish_ExteriorFramePaintColors As WeltaRia.Question
    Public QV115_ColorFinish_ExteriorFramePaintColorsAnswer As String
    Public Q116_ColorFinish_ExteriorFiberglassSlabPainting As WeltaRia.Question
    Public QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String
    Public Q117_ColorFinish_ExteriorGlassMouldingPainting As WeltaRia.Question
    Public QV117_ColorFinish_ExteriorGlassMouldingPaintingAnswer As String
    Public Q118_ColorFinish_InteriorFiberglassSlabPainting As WeltaRia.Question
    Public QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String
    Public Q119_ColorFinish_InteriorGlassMouldingPainting As WeltaRia.Question
    Public QV119_ColorFinish_InteriorGlassMouldingPaintingAnswer As String
    Public Q121_ColorFinish_ExteriorPostColor As WeltaRia.Question
    Public QV121_ColorFinish_ExteriorPostColorAnswer As String
    Public Q122_ColorFinish_InteriorPostColor As WeltaRia.Question
    Public QV122_ColorFinish_InteriorPostColorAnswer As String
    Public Q123_ColorFinish_InteriorFramePaintColors As WeltaRia.Question
    Public QV123_ColorFinish_InteriorFramePaintColorsAnswer As String
    Public Q124_ColorFinish_ExteriorFrameStopperColor As WeltaRia.Question
    Public QV124_ColorFinish_ExteriorFrameStopperColorAnswer As String
    Public Q135_ColorFinish_Stain As WeltaRia.Question
    Public QV135_ColorFinish_StainAnswer As String
    Public Q137_ColorFinish_Stainingmode As WeltaRia.Question
    Public QV137_ColorFinish_StainingmodeAnswer As String
    Public Q138_ColorFinish_StainingKitQuantity As WeltaRia.Question
    Public QV138_ColorFinish_StainingKitQuantityAnswer As String
    Public Q162_ColorFinish_ExteriorKickPanelColor As WeltaRia.Question
    Public QV162_ColorFinish_ExteriorKickPanelColorAnswer As String
    Public Q163_ColorFinish_InteriorKickPanelColor As WeltaRia.Question
    Public QV163_ColorFinish_InteriorKickPanelColorAnswer As String
    ''' <summary>
    ''' All hardware questions keep String answers, including the quantities and lengths such as
    ''' QV106, so numeric use needs a conversion first.
    ''' </summary>
    Public Group73_Hardware As WeltaRia.QuestionGroup
    Public Q74_Hardware_HardwareType As WeltaRia.Question
    Public QV74_Hardware_HardwareTypeAnswer As String
    Public Q75_Hardware_SlabPrepforDoorCloserPanicBar As WeltaRia.Question
    Public QV75_Hardware_SlabPrepforDoorCloserPanicBarAnswer As String
    Public Q83_Hardware_MultiPointHandleType As WeltaRia.Question
    Public QV83_Hardware_MultiPointHandleTypeAnswer As String
    Public Q84_Hardware_HingeType As WeltaRia.Question
    Public QV84_Hardware_HingeTypeAnswer As String
    Public Q85_Hardware_FinialTypeBallBearingHingesOnly As WeltaRia.Question
    Public QV85_Hardware_FinialTypeBallBearingHingesOnlyAnswer As String
    Public Q86_Hardware_HingesonSidelite As WeltaRia.Question
    Public QV86_Hardware_HingesonSideliteAnswer As String
    Public Q87_Hardware_KeyedAlike As WeltaRia.Question
    Public QV87_Hardware_KeyedAlikeAnswer As String
    Public Q88_Hardware_PrepWoodFrameforSecurityPlate As WeltaRia.Question
    Public QV88_Hardware_PrepWoodFrameforSecurityPlateAnswer As String
    Public Q89_Hardware_DoorKnocker As WeltaRia.Question
    Public QV89_Hardware_DoorKnockerAnswer As String
    Public Q90_Hardware_DoorKnockerQuantity As WeltaRia.Question
    Public QV90_Hardware_DoorKnockerQuantityAnswer As String
    Public Q91_Hardware_PeepSite As WeltaRia.Question
    Public QV91_Hardware_PeepSiteAnswer As String
    Public Q92_Hardware_PeepLocation As WeltaRia.Question
    Public QV92_Hardware_PeepLocationAnswer As String
    Public Q93_Hardware_PeepQuantity As WeltaRia.Question
    Public QV93_Hardware_PeepQuantityAnswer As String
    Public Q94_Hardware_MailSlot As WeltaRia.Question
    Public QV94_Hardware_MailSlotAnswer As String
    Public Q95_Hardware_BoreRequirements As WeltaRia.Question
    Public QV95_Hardware_BoreRequirementsAnswer As String
    Public Q97_Hardware_BoreHeight As WeltaRia.Question
    Public QV97_Hardware_BoreHeightAnswer As String
    Public Q99_Hardware_PrepSlabforLatchPlate As WeltaRia.Question
    Public QV99_Hardware_PrepSlabforLatchPlateAnswer As String
    Public Q100_Hardware_CustomDummyHandle As WeltaRia.Question
    Public QV100_Hardware_CustomDummyHandleAnswer As String
    Public Q101_Hardware_Deadboltdiameter As WeltaRia.Question
    Public QV101_Hardware_DeadboltdiameterAnswer As String
    Public Q102_Hardware_SemiActivePanelBoreRequirements As WeltaRia.Question
    Public QV102_Hardware_SemiActivePanelBoreRequirementsAnswer As String
    Public Q103_Hardware_Level40SecurityPackage As WeltaRia.Question
    Public QV103_Hardware_Level40SecurityPackageAnswer As String
    Public Q104_Hardware_StrikeOption As WeltaRia.Question
    Public QV104_Hardware_StrikeOptionAnswer As String
    Public Q105_Hardware_PullBarStyle As WeltaRia.Question
    Public QV105_Hardware_PullBarStyleAnswer As String
    Public Q106_Hardware_PullBarLength As WeltaRia.Question
    Public QV106_Hardware_PullBarLengthAnswer As String
    Public Q107_Hardware_PullBarColor As WeltaRia.Question
    Public QV107_Hardware_PullBarColorAnswer As String
    ''' <summary>
    ''' Screen and Parts are single-question groups, each holding one QuestionGroup, one Question
    ''' and one String answer.
    ''' </summary>
    Public Group108_Screen As WeltaRia.QuestionGroup
    Public Q109_Screen_ScreenOption As WeltaRia.Question
    Public QV109_Screen_ScreenOptionAnswer As String
    Public Group165_Parts As WeltaRia.QuestionGroup
    Public Q166_Parts_PartReason As WeltaRia.Question
    Public QV166_Parts_PartReasonAnswer As String
    ''' <summary>
    ''' Dimensions follow the same pairing. Names ending in Free go with a Single Value field (D1,
    ''' D6, D10, D62, D63, D66, D67), while D7 and D96 go with a String answer.
    ''' </summary>
    Public D1_CallHeightFree As WeltaRia.Dimension
    Public DV1_CallHeightValue As Single
    Public D6_CallWidthFree As WeltaRia.Dimension
    Public DV6_CallWidthValue As Single
    ''' <summary>
    ''' D7 and D10 are separate fields, a String answer and a Single value. Assigning one leaves the
    ''' other at its own value.
    ''' </summary>
    Public D7_SideliteCallWidth As WeltaRia.Dimension
    Public DV7_SideliteCallWidthAnswer As String
    Public D10_SideliteCallWidthFree As WeltaRia.Dimension
    Public DV10_SideliteCallWidthValue As Single
    Public D62_PanelWidthFree As WeltaRia.Dimension
    Public DV62_PanelWidthValue As Single
    Public D63_PanelHeightFree As WeltaRia.Dimension
    Public DV63_PanelHeightValue As Single
    Public D66_FrameHeightFree As WeltaRia.Dimension
    Public DV66_FrameHeightValue As Single
    Public D67_FrameWidthFree As WeltaRia.Dimension
    Public DV67_FrameWidthValue As Single
    ''' <summary>
    ''' Like D7, this dimension stores its answer as text in DV96, not as a number. It is held apart
    ''' from the Single in DV1.
    ''' </summary>
    Public D96_CallHeight As WeltaRia.Dimension
    Public DV96_CallHeightAnswer As String

    ''' <summary>
    ''' Copies values from oWindow into the plain fields above. Call it only after oWindow is set,
    ''' and again if the window changes, because the fields hold values taken at the time of the
    ''' call.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub InitOtherFields()
      'Since this method is not called by the engine directly, and it doesn't have the [Script()] attribute, 
      '  it won't show up in the Parts Builder as a script that needs to be implemented. 
      '  However, it will still be scanned into the PM's DelegateMap when we scan for JET-based delegates
      If (oWindow Is Nothing) Then
        ' Returning here leaves every field untouched, including values from an earlier call on
        ' the same instance. No property of a missing window is ever read.
        Exit Sub
      End If

      ' The five reads that follow are independent of each other, so their order does not affect
      ' the result.
      iSeriesID = oWindow.SeriesID
      iShape = oWindow.Shape
      iPType = oWindow.ProductType
      iBasePType = oWindow.BaseProductType
      iPConf = oWindow.ProductConfiguration
      ' ToString on an enum value gives the member's name, or its number as digits when the value
      ' matches no named member. For example, a defined product type yields its name.
      sPType = oWindow.ProductType.ToString

      ' The lookup result is tested for Nothing before its GPI is read, because a missing pattern
      ' is handled by the check below.
      Dim oGrille As AGrillePattern
      oGrille = oWindow.GetGrillePatternFromThisOrParent
      ' When no pattern is returned, iGPI is not reset. A repeated call on the same instance keeps
      ' the earlier value; on a new instance it stays 0.
      If (Not oGrille Is Nothing) Then
        iGPI = oGrille.GPI
      End If
    End Sub

  End Class
End Class
