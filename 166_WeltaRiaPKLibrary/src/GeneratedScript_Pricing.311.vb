' Holds per-window working state for the pricing script in the nested class WindowInfo_PB8: a
' window object, copies of several of its properties, and public slots for question groups,
' questions, answer values, dimensions and paired Boolean flags. InitOtherFields is the only logic
' here. It reads oWindow and fills the copied scalar fields, the grille GPI and the glass list, so
' oWindow must be assigned before it runs. Every other field is a plain public slot that this
' class never writes, so each keeps its language default (False, 0, Nothing) until outside code
' assigns it. Option Strict Off lets this file use implicit narrowing conversions and late
' binding.
Option Strict Off
Option Explicit On
Imports System
Imports WeltaRia.Interface.Wrappers
Imports Stopwatch = System.Diagnostics.Stopwatch

Imports WeltaRia
Imports WeltaRia.ContentRuleEngineHolder
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Private Class WindowInfo_PB8
        ''' <summary>
        ''' Source object for InitOtherFields. Every copied field below is read from this window, so
        ''' it must be assigned before that method runs. If it is left as Nothing, the method
        ''' returns at once and all copies keep their defaults.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Snapshot of oWindow.SeriesID taken when InitOtherFields runs. It does not follow later
        ''' changes on the window unless the method is called again.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Copy of oWindow.Shape, held as a WindowTypes value so callers can read it without going
        ''' back to the window object.
        ''' </summary>
        Public iShape As WeltaRia.WindowTypes
        ''' <summary>
        ''' Copy of oWindow.ProductType. sPType holds the text form of the same property, read in
        ''' the same call, so the two describe one value in two forms.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes
        ''' <summary>
        ''' Copy of oWindow.BaseProductType. It is kept in a separate field from iPType because the
        ''' window exposes the two as separate properties.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes
        ''' <summary>
        ''' Copy of oWindow.ProductConfiguration, taken in the same pass as the other scalar copies.
        ''' </summary>
        Public iPConf As WeltaRia.ProductConfigurations
        ''' <summary>
        ''' Text produced by ProductType.ToString() inside InitOtherFields. It stays Nothing until
        ''' that method has run against a non-null window.
        ''' </summary>
        Public sPType As String
        ''' <summary>
        ''' Receives the GPI of the grille pattern found for the window. When no pattern is found
        ''' this field is not touched. A fresh instance therefore keeps 0, and a reused instance
        ''' keeps whatever value it held before the call.
        ''' </summary>
        Public iGPI As Integer
        ''' <summary>
        ''' Passed as it stands to oWindow.GetGlassObjects. Nothing in this class creates the list,
        ''' so its state before that call depends on whoever set this field.
        ''' </summary>
        Public oGlassList As WeltaRia.GlassList

        ''' <summary>
        ''' Fills the copied fields from oWindow in one pass. Being Private, it can be called only
        ''' from code inside WindowInfo_PB8, including its other partial declarations. The steps run
        ''' in order: guard, scalar copies, grille lookup, glass objects. Example: with oWindow set
        ''' and no grille pattern, iSeriesID through sPType are filled, iGPI keeps its prior value,
        ''' and GetGlassObjects still runs.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Guard against a missing window. Without it, the first property read would fail on a
            ' null reference. With it, calling before oWindow is set is a silent no-op.
            If Me.oWindow Is Nothing Then Exit Sub
            ' The property copies take values at this moment only. Any change made to the window
            ' afterwards is not reflected here until the method runs again.
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iShape = Me.oWindow.Shape
            Me.iPType = Me.oWindow.ProductType
            Me.iBasePType = Me.oWindow.BaseProductType
            Me.iPConf = Me.oWindow.ProductConfiguration
            ' Reads ProductType a second time rather than converting iPType. Both come from the
            ' same property during one call.
            Me.sPType = Me.oWindow.ProductType.ToString()
            ' The lookup may return Nothing, which the next line checks before GPI is read.
            Dim cGrille As WeltaRia.AGrillePattern = Me.oWindow.GetGrillePatternFromThisOrParent()
            ' Only a found pattern updates iGPI. The missing-pattern case deliberately leaves the
            ' field unchanged instead of resetting it.
            If cGrille IsNot Nothing Then
                ' Copies GPI as an Integer. Example: if a first call finds a pattern with GPI 3
                ' and a later call on the same instance finds none, iGPI still reads 3.
                Me.iGPI = cGrille.GPI
            End If
            ' Runs last, after the scalar copies and grille lookup, so an exception here leaves
            ' the earlier fields already filled. Both flag arguments are passed as False, and
            ' oGlassList is handed over without any check of its own.
            Me.oWindow.GetGlassObjects(Me.oGlassList, False, False)
        End Sub
        ''' <summary>
        ''' Start of the flag fields, each a pair sharing a suffix: a CFNotSet_ Boolean and a CF_
        ''' Boolean. Both members of every pair start False, the Boolean default, because this class
        ''' never assigns them.
        ''' </summary>
        Public CFNotSet_IsUsingFullPanel As Boolean
        Public CF_IsUsingFullPanel As Boolean
        ''' <summary>
        ''' The IsSlabCallWidth pairs for 12, 14, 42, 32, 34, 36, 29 and 35 are declared as separate
        ''' fields rather than one lookup. Each number has its own independent pair of Booleans.
        ''' </summary>
        Public CFNotSet_IsSlabCallWidth12 As Boolean
        Public CF_IsSlabCallWidth12 As Boolean
        Public CFNotSet_IsSlabCallWidth14 As Boolean
        Public CF_IsSlabCallWidth14 As Boolean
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
        Public CFNotSet_IsPModNotDefined_LitePrice As Boolean
        Public CF_IsPModNotDefined_LitePrice As Boolean
        ''' <summary>
        ''' Flag pair with the IsSlabStock2015 suffix. Like every pair here, it is just two public
        ''' Booleans with no logic attached in this class.
        ''' </summary>
        Public CFNotSet_IsSlabStock2015 As Boolean
        Public CF_IsSlabStock2015 As Boolean
        Public CFNotSet_IsSlabCallWidth42 As Boolean
        Public CF_IsSlabCallWidth42 As Boolean
        ''' <summary>
        ''' The Toplite height pairs (614, 140126, 260138) and jamb pairs (0549, 559874, 9875135)
        ''' follow the same two-Boolean pattern. The digits are part of the field names only.
        ''' </summary>
        Public CFNotSet_isTopliteHeight614 As Boolean
        Public CF_isTopliteHeight614 As Boolean
        Public CFNotSet_isTopliteHeight140126 As Boolean
        Public CF_isTopliteHeight140126 As Boolean
        Public CFNotSet_isTopliteHeight260138 As Boolean
        Public CF_isTopliteHeight260138 As Boolean
        Public CFNotSet_isTopliteJamb0549 As Boolean
        Public CF_isTopliteJamb0549 As Boolean
        Public CFNotSet_isTopliteJamb559874 As Boolean
        Public CF_isTopliteJamb559874 As Boolean
        Public CFNotSet_isTopliteJamb9875135 As Boolean
        Public CF_isTopliteJamb9875135 As Boolean
        Public CFNotSet_IsSlabCallWidth32 As Boolean
        Public CF_IsSlabCallWidth32 As Boolean
        Public CFNotSet_IsSlabCallWidth34 As Boolean
        Public CF_IsSlabCallWidth34 As Boolean
        Public CFNotSet_IsSlabCallWidth36 As Boolean
        Public CF_IsSlabCallWidth36 As Boolean
        Public CFNotSet_IsSlabCallWidth29 As Boolean
        Public CF_IsSlabCallWidth29 As Boolean
        Public CFNotSet_IsSlabCallWidth35 As Boolean
        Public CF_IsSlabCallWidth35 As Boolean
        Public CFNotSet_IsProductOneColor_Slab_CompareEI As Boolean
        Public CF_IsProductOneColor_Slab_CompareEI As Boolean
        Public CFNotSet_IsFrameExtended As Boolean
        Public CF_IsFrameExtended As Boolean
        ''' <summary>
        ''' Flag pairs whose suffixes name client IDs or a client group. Like the rest, both
        ''' Booleans of each pair default to False.
        ''' </summary>
        Public CFNotSet_IsClientIDA8000 As Boolean
        Public CF_IsClientIDA8000 As Boolean
        Public CFNotSet_IsClientGroupN1285 As Boolean
        Public CF_IsClientGroupN1285 As Boolean
        Public CFNotSet_IsClientIDV1047 As Boolean
        Public CF_IsClientIDV1047 As Boolean
        Public CFNotSet_IsClientIDA2040 As Boolean
        Public CF_IsClientIDA2040 As Boolean
        Public CFNotSet_IsClientIDS3800 As Boolean
        Public CF_IsClientIDS3800 As Boolean
        ''' <summary>
        ''' Start of the question slots. Each QuestionGroup field is followed by pairs of a Question
        ''' object and its answer value. The numeric prefix after Q or QV ties a question to its
        ''' answer field, for example Q3_ with QV3_.
        ''' </summary>
        Public Group2_Frame As WeltaRia.QuestionGroup
        Public Q3_Frame_BaseJambDepth As WeltaRia.Question
        ''' <summary>
        ''' Answer slots typed String default to Nothing, not an empty string, until assigned.
        ''' </summary>
        Public QV3_Frame_BaseJambDepthAnswer As String
        Public Q4_Frame_JambWidth As WeltaRia.Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q17_Frame_FrameThickness As WeltaRia.Question
        Public QV17_Frame_FrameThicknessAnswer As String
        Public Q18_Frame_PrepGrooveFrameforBrick As WeltaRia.Question
        Public QV18_Frame_PrepGrooveFrameforBrickAnswer As String
        Public Q19_Frame_PrepFrameforStormDoor As WeltaRia.Question
        Public QV19_Frame_PrepFrameforStormDoorAnswer As String
        Public Q20_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV20_Frame_InteriorFrameMaterialAnswer As String
        ''' <summary>
        ''' Questions whose names end in FreeNumeric pair with a Single value field instead of a
        ''' String answer. Those values start at 0.0 until set.
        ''' </summary>
        Public Q21_Frame_CustomInteriorJambExtensionWidthFreeNumeric As WeltaRia.Question
        Public QV21_Frame_CustomInteriorJambExtensionWidthFloatValue As Single
        Public Q22_Frame_BrickmouldorNailFin As WeltaRia.Question
        Public QV22_Frame_BrickmouldorNailFinAnswer As String
        Public Q23_Frame_PrepBrickmouldforStormDoor As WeltaRia.Question
        Public QV23_Frame_PrepBrickmouldforStormDoorAnswer As String
        Public Q24_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV24_Frame_PVCMultipurposemouldingAnswer As String
        Public Q25_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV25_Frame_ExteriorFrameMaterialAnswer As String
        Public Q27_Frame_PolyflexStrip As WeltaRia.Question
        Public QV27_Frame_PolyflexStripAnswer As String
        ''' <summary>
        ''' Another free-numeric question. Its value field is a Single, so any string assigned to it
        ''' is converted implicitly under Option Strict Off.
        ''' </summary>
        Public Q28_Frame_CustomExteriorJambExtensionDepthFreeNumeric As WeltaRia.Question
        Public QV28_Frame_CustomExteriorJambExtensionDepthFloatValue As Single
        Public Q29_Frame_OtherJambExtensionWidth As WeltaRia.Question
        Public QV29_Frame_OtherJambExtensionWidthAnswer As String
        Public Q30_Frame_CustomExteriorJambExtensionWidth As WeltaRia.Question
        Public QV30_Frame_CustomExteriorJambExtensionWidthAnswer As String
        ''' <summary>
        ''' Free-numeric question paired with the Single QV31 value. It is the last numeric one in
        ''' the Frame group.
        ''' </summary>
        Public Q31_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question
        Public QV31_Frame_CustomJambOverallWidthFloatValue As Single
        Public Q53_Frame_PrepFrametoreceivekeepers As WeltaRia.Question
        Public QV53_Frame_PrepFrametoreceivekeepersAnswer As String
        ''' <summary>
        ''' The Frame group continues with string-answer questions numbered 94 through 156. The
        ''' numbers are not contiguous, so a prefix gap does not mean a slot is absent from this
        ''' group.
        ''' </summary>
        Public Q94_Frame_SillType As WeltaRia.Question
        Public QV94_Frame_SillTypeAnswer As String
        Public Q95_Frame_SillFinish As WeltaRia.Question
        Public QV95_Frame_SillFinishAnswer As String
        Public Q96_Frame_SillDepth As WeltaRia.Question
        Public QV96_Frame_SillDepthAnswer As String
        Public Q97_Frame_SillExtension As WeltaRia.Question
        Public QV97_Frame_SillExtensionAnswer As String
        Public Q98_Frame_HandicappedSillDepth As WeltaRia.Question
        Public QV98_Frame_HandicappedSillDepthAnswer As String
        Public Q147_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV147_Frame_TransomFrameMaterialAnswer As String
        Public Q151_Frame_ThermalBreakColor As WeltaRia.Question
        Public QV151_Frame_ThermalBreakColorAnswer As String
        Public Q155_Frame_BrickmouldInstallation As WeltaRia.Question
        Public QV155_Frame_BrickmouldInstallationAnswer As String
        Public Q156_Frame_BrickmouldSize As WeltaRia.Question
        Public QV156_Frame_BrickmouldSizeAnswer As String
        ''' <summary>
        ''' Second question group. The same Question and String-answer pairing applies to every
        ''' member through the end of the group.
        ''' </summary>
        Public Group6_DoorPanel As WeltaRia.QuestionGroup
        Public Q7_DoorPanel_CustomSlabMadeToOrder As WeltaRia.Question
        Public QV7_DoorPanel_CustomSlabMadeToOrderAnswer As String
        Public Q32_DoorPanel_SteelSlabStyle As WeltaRia.Question
        Public QV32_DoorPanel_SteelSlabStyleAnswer As String
        Public Q34_DoorPanel_EdgeCapand18lockblock As WeltaRia.Question
        Public QV34_DoorPanel_EdgeCapand18lockblockAnswer As String
        Public Q90_DoorPanel_DecorativeShelf As WeltaRia.Question
        Public QV90_DoorPanel_DecorativeShelfAnswer As String
        Public Q108_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV108_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q116_DoorPanel_CamingOptions As WeltaRia.Question
        Public QV116_DoorPanel_CamingOptionsAnswer As String
        Public Q117_DoorPanel_StandardGlazingMethod As WeltaRia.Question
        Public QV117_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q118_DoorPanel_GlassSize As WeltaRia.Question
        Public QV118_DoorPanel_GlassSizeAnswer As String
        Public Q119_DoorPanel_StandardGlazingType As WeltaRia.Question
        Public QV119_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q120_DoorPanel_EnergeticGlass As WeltaRia.Question
        Public QV120_DoorPanel_EnergeticGlassAnswer As String
        Public Q123_DoorPanel_GlassMoulding As WeltaRia.Question
        Public QV123_DoorPanel_GlassMouldingAnswer As String
        Public Q125_DoorPanel_CustomGlassCutOutLocation As WeltaRia.Question
        Public QV125_DoorPanel_CustomGlassCutOutLocationAnswer As String
        Public Q127_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV127_DoorPanel_GlassQuantityAnswer As String
        Public Q133_DoorPanel_FiberglassSlabTexture As WeltaRia.Question
        Public QV133_DoorPanel_FiberglassSlabTextureAnswer As String
        Public Q134_DoorPanel_DynastieMouldingInstallation As WeltaRia.Question
        Public QV134_DoorPanel_DynastieMouldingInstallationAnswer As String
        Public Q135_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV135_DoorPanel_ExecutivePanelAnswer As String
        Public Q138_DoorPanel_PrestigeMouldingStyle As WeltaRia.Question
        Public QV138_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Q140_DoorPanel_PrestigeMouldingInstallation As WeltaRia.Question
        Public QV140_DoorPanel_PrestigeMouldingInstallationAnswer As String
        Public Q142_DoorPanel_FiberglassSlabStyle As WeltaRia.Question
        Public QV142_DoorPanel_FiberglassSlabStyleAnswer As String
        Public Q143_DoorPanel_FiberglassSlabManufacturer As WeltaRia.Question
        Public QV143_DoorPanel_FiberglassSlabManufacturerAnswer As String
        Public Q144_DoorPanel_ReinforcementBar As WeltaRia.Question
        Public QV144_DoorPanel_ReinforcementBarAnswer As String
        Public Q148_DoorPanel_StandardGlassStrength As WeltaRia.Question
        Public QV148_DoorPanel_StandardGlassStrengthAnswer As String
        ''' <summary>
        ''' Third group, with the same pairing pattern. Its prefixes interleave numerically with
        ''' those of the previous group.
        ''' </summary>
        Public Group8_SidelitePanel As WeltaRia.QuestionGroup
        Public Q9_SidelitePanel_SideliteCustomSlabMadeToOrder As WeltaRia.Question
        Public QV9_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer As String
        Public Q33_SidelitePanel_SteelSideliteStyle As WeltaRia.Question
        Public QV33_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q109_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV109_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q110_SidelitePanel_SideliteStandardGlazingMethod As WeltaRia.Question
        Public QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Q111_SidelitePanel_SideliteStandardGlazingType As WeltaRia.Question
        Public QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
        Public Q112_SidelitePanel_SideliteStandardGlassStrength As WeltaRia.Question
        Public QV112_SidelitePanel_SideliteStandardGlassStrengthAnswer As String
        Public Q113_SidelitePanel_SideliteEnergeticGlass As WeltaRia.Question
        Public QV113_SidelitePanel_SideliteEnergeticGlassAnswer As String
        Public Q122_SidelitePanel_SideliteGlassSize As WeltaRia.Question
        Public QV122_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q124_SidelitePanel_SideliteGlassMoulding As WeltaRia.Question
        Public QV124_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q126_SidelitePanel_SideliteCustomGlassCutOutLocation As WeltaRia.Question
        Public QV126_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer As String
        Public Q128_SidelitePanel_SideliteGlassQuantity As WeltaRia.Question
        Public QV128_SidelitePanel_SideliteGlassQuantityAnswer As String
        Public Q132_SidelitePanel_FiberglassSideliteTexture As WeltaRia.Question
        Public QV132_SidelitePanel_FiberglassSideliteTextureAnswer As String
        Public Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption As WeltaRia.Question
        Public QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer As String
        Public Q137_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV137_SidelitePanel_SideliteExecutivePanelAnswer As String
        Public Q139_SidelitePanel_SidelitePrestigeMouldingStyle As WeltaRia.Question
        Public QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String
        Public Q141_SidelitePanel_SidelitePrestigeMouldingInstallation As WeltaRia.Question
        Public QV141_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer As String
        ''' <summary>
        ''' Fourth group. All its questions pair with String answers, and none are free-numeric.
        ''' </summary>
        Public Group12_UnitType As WeltaRia.QuestionGroup
        Public Q13_UnitType_OperationVenting As WeltaRia.Question
        Public QV13_UnitType_OperationVentingAnswer As String
        Public Q15_UnitType_DirectSetSideliteOptions As WeltaRia.Question
        Public QV15_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q16_UnitType_ConfigurationOperationVenting As WeltaRia.Question
        Public QV16_UnitType_ConfigurationOperationVentingAnswer As String
        Public Q26_UnitType_SwingOrientation As WeltaRia.Question
        Public QV26_UnitType_SwingOrientationAnswer As String
        Public Q39_UnitType_CommodityDoor As WeltaRia.Question
        Public QV39_UnitType_CommodityDoorAnswer As String
        Public Q75_UnitType_SlabMaterial As WeltaRia.Question
        Public QV75_UnitType_SlabMaterialAnswer As String
        Public Q84_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV84_UnitType_MullingConstructionMethodAnswer As String
        Public Q91_UnitType_FiberglassDoorManufacturer As WeltaRia.Question
        Public QV91_UnitType_FiberglassDoorManufacturerAnswer As String
        Public Q121_UnitType_UnitType As WeltaRia.Question
        Public QV121_UnitType_UnitTypeAnswer As String
        Public Q130_UnitType_FireRatedDoor As WeltaRia.Question
        Public QV130_UnitType_FireRatedDoorAnswer As String
        Public Q145_UnitType_AssembledSidelite As WeltaRia.Question
        Public QV145_UnitType_AssembledSideliteAnswer As String
        Public Q146_UnitType_TemplateRequired As WeltaRia.Question
        Public QV146_UnitType_TemplateRequiredAnswer As String
        Public Q149_UnitType_MastergrainFrame As WeltaRia.Question
        Public QV149_UnitType_MastergrainFrameAnswer As String
        Public Q152_UnitType_FiberglassDoorTexture As WeltaRia.Question
        Public QV152_UnitType_FiberglassDoorTextureAnswer As String
        ''' <summary>
        ''' Hardware group, the largest run of String-answer pairs in the class. Prefixes go from 36
        ''' to 62 with gaps, then end at 129.
        ''' </summary>
        Public Group35_Hardware As WeltaRia.QuestionGroup
        Public Q36_Hardware_HardwareType As WeltaRia.Question
        Public QV36_Hardware_HardwareTypeAnswer As String
        Public Q37_Hardware_MultiPointHandleType As WeltaRia.Question
        Public QV37_Hardware_MultiPointHandleTypeAnswer As String
        Public Q38_Hardware_HingeType As WeltaRia.Question
        Public QV38_Hardware_HingeTypeAnswer As String
        Public Q40_Hardware_FinialTypeBallBearingHingesOnly As WeltaRia.Question
        Public QV40_Hardware_FinialTypeBallBearingHingesOnlyAnswer As String
        Public Q41_Hardware_HingesonSidelite As WeltaRia.Question
        Public QV41_Hardware_HingesonSideliteAnswer As String
        Public Q42_Hardware_KeyedAlike As WeltaRia.Question
        Public QV42_Hardware_KeyedAlikeAnswer As String
        Public Q43_Hardware_PrepWoodFrameforSecurityPlate As WeltaRia.Question
        Public QV43_Hardware_PrepWoodFrameforSecurityPlateAnswer As String
        Public Q44_Hardware_DoorKnocker As WeltaRia.Question
        Public QV44_Hardware_DoorKnockerAnswer As String
        Public Q45_Hardware_DoorKnockerQuantity As WeltaRia.Question
        Public QV45_Hardware_DoorKnockerQuantityAnswer As String
        Public Q46_Hardware_PeepSite As WeltaRia.Question
        Public QV46_Hardware_PeepSiteAnswer As String
        Public Q47_Hardware_PeepLocation As WeltaRia.Question
        Public QV47_Hardware_PeepLocationAnswer As String
        Public Q48_Hardware_PeepQuantity As WeltaRia.Question
        Public QV48_Hardware_PeepQuantityAnswer As String
        Public Q49_Hardware_MailSlot As WeltaRia.Question
        Public QV49_Hardware_MailSlotAnswer As String
        Public Q50_Hardware_BoreRequirements As WeltaRia.Question
        Public QV50_Hardware_BoreRequirementsAnswer As String
        Public Q52_Hardware_BoreHeight As WeltaRia.Question
        Public QV52_Hardware_BoreHeightAnswer As String
        Public Q54_Hardware_PrepSlabforLatchPlate As WeltaRia.Question
        Public QV54_Hardware_PrepSlabforLatchPlateAnswer As String
        Public Q55_Hardware_CustomDummyHandle As WeltaRia.Question
        Public QV55_Hardware_CustomDummyHandleAnswer As String
        Public Q56_Hardware_Deadboltdiameter As WeltaRia.Question
        Public QV56_Hardware_DeadboltdiameterAnswer As String
        Public Q57_Hardware_SemiActivePanelBoreRequirements As WeltaRia.Question
        Public QV57_Hardware_SemiActivePanelBoreRequirementsAnswer As String
        Public Q58_Hardware_StrikeOption As WeltaRia.Question
        Public QV58_Hardware_StrikeOptionAnswer As String
        Public Q59_Hardware_SlabPrepforDoorCloserPanicBar As WeltaRia.Question
        Public QV59_Hardware_SlabPrepforDoorCloserPanicBarAnswer As String
        Public Q60_Hardware_PullBarStyle As WeltaRia.Question
        Public QV60_Hardware_PullBarStyleAnswer As String
        Public Q61_Hardware_PullBarLength As WeltaRia.Question
        Public QV61_Hardware_PullBarLengthAnswer As String
        Public Q62_Hardware_PullBarColor As WeltaRia.Question
        Public QV62_Hardware_PullBarColorAnswer As String
        Public Q129_Hardware_Level40SecurityPackage As WeltaRia.Question
        Public QV129_Hardware_Level40SecurityPackageAnswer As String
        ''' <summary>
        ''' Single-question group. A group field and its question are separate slots, so either can
        ''' be set without the other.
        ''' </summary>
        Public Group63_Screen As WeltaRia.QuestionGroup
        Public Q64_Screen_ScreenOption As WeltaRia.Question
        Public QV64_Screen_ScreenOptionAnswer As String
        ''' <summary>
        ''' Color and finish group. Every question in it pairs with a String answer.
        ''' </summary>
        Public Group65_ColorFinish As WeltaRia.QuestionGroup
        Public Q66_ColorFinish_Paint As WeltaRia.Question
        Public QV66_ColorFinish_PaintAnswer As String
        Public Q67_ColorFinish_PaintColor As WeltaRia.Question
        Public QV67_ColorFinish_PaintColorAnswer As String
        Public Q68_ColorFinish_ScreenColor As WeltaRia.Question
        Public QV68_ColorFinish_ScreenColorAnswer As String
        Public Q69_ColorFinish_ExteriorPaintColor As WeltaRia.Question
        Public QV69_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q70_ColorFinish_BrickmouldPaintColors As WeltaRia.Question
        Public QV70_ColorFinish_BrickmouldPaintColorsAnswer As String
        Public Q71_ColorFinish_InteriorPaintColor As WeltaRia.Question
        Public QV71_ColorFinish_InteriorPaintColorAnswer As String
        Public Q72_ColorFinish_ExteriorColor As WeltaRia.Question
        Public QV72_ColorFinish_ExteriorColorAnswer As String
        Public Q73_ColorFinish_InteriorColor As WeltaRia.Question
        Public QV73_ColorFinish_InteriorColorAnswer As String
        Public Q74_ColorFinish_ExteriorFramePaintColors As WeltaRia.Question
        Public QV74_ColorFinish_ExteriorFramePaintColorsAnswer As String
        Public Q76_ColorFinish_InteriorSlabColor As WeltaRia.Question
        Public QV76_ColorFinish_InteriorSlabColorAnswer As String
        Public Q77_ColorFinish_InteriorGlassMouldingPaintColors As WeltaRia.Question
        Public QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer As String
        Public Q78_ColorFinish_ExteriorSlabStandardColor As WeltaRia.Question
        Public QV78_ColorFinish_ExteriorSlabStandardColorAnswer As String
        Public Q79_ColorFinish_ExteriorGlassMouldingPaintColors As WeltaRia.Question
        Public QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer As String
        Public Q80_ColorFinish_ExteriorFiberglassSlabPainting As WeltaRia.Question
        Public QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String
        Public Q81_ColorFinish_ExteriorGlassMouldingPainting As WeltaRia.Question
        Public QV81_ColorFinish_ExteriorGlassMouldingPaintingAnswer As String
        Public Q82_ColorFinish_InteriorFiberglassSlabPainting As WeltaRia.Question
        Public QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String
        Public Q83_ColorFinish_InteriorGlassMouldingPainting As WeltaRia.Question
        Public QV83_ColorFinish_InteriorGlassMouldingPaintingAnswer As String
        Public Q85_ColorFinish_ExteriorPostColor As WeltaRia.Question
        Public QV85_ColorFinish_ExteriorPostColorAnswer As String
        Public Q86_ColorFinish_InteriorPostColor As WeltaRia.Question
        Public QV86_ColorFinish_InteriorPostColorAnswer As String
        Public Q87_ColorFinish_InteriorFramePaintColors As WeltaRia.Question
        Public QV87_ColorFinish_InteriorFramePaintColorsAnswer As String
        Public Q88_ColorFinish_ExteriorFrameStopperColor As WeltaRia.Question
        Public QV88_ColorFinish_ExteriorFrameStopperColorAnswer As String
        Public Q89_ColorFinish_Stain As WeltaRia.Question
        Public QV89_ColorFinish_StainAnswer As String
        Public Q92_ColorFinish_Stainingmode As WeltaRia.Question
        Public QV92_ColorFinish_StainingmodeAnswer As String
        Public Q93_ColorFinish_StainingKitQuantity As WeltaRia.Question
        Public QV93_ColorFinish_StainingKitQuantityAnswer As String
        Public Q153_ColorFinish_ExteriorKickPanelColor As WeltaRia.Question
        Public QV153_ColorFinish_ExteriorKickPanelColorAnswer As String
        Public Q154_ColorFinish_InteriorKickPanelColor As WeltaRia.Question
        Public QV154_ColorFinish_InteriorKickPanelColorAnswer As String
        ''' <summary>
        ''' Unlike the other group slots, GPQA is typed Glass rather than QuestionGroup, even though
        ''' question Q150 follows it. Code that treats all group fields alike must allow for this
        ''' type difference.
        ''' </summary>
        Public GPQA As WeltaRia.Glass
        ''' <summary>
        ''' Question listed under the Glass-typed GPQA slot, with a String answer like the others.
        ''' </summary>
        Public Q150_GPQA_GrilleDivisionType As WeltaRia.Question
        Public QV150_GPQA_GrilleDivisionTypeAnswer As String
        ''' <summary>
        ''' Parts group. It holds one question with a String answer.
        ''' </summary>
        Public Group159_Parts As WeltaRia.QuestionGroup
        Public Q160_Parts_PartReason As WeltaRia.Question
        Public QV160_Parts_PartReasonAnswer As String
        ''' <summary>
        ''' Start of the dimension slots. Each Dimension field pairs with a value field sharing its
        ''' numeric prefix. Those ending in Free pair with a Single value that starts at 0.0.
        ''' </summary>
        Public D1_FrameHeightFree As WeltaRia.Dimension
        Public DV1_FrameHeightValue As Single
        Public D5_CallHeightFree As WeltaRia.Dimension
        Public DV5_CallHeightValue As Single
        Public D10_CallWidthFree As WeltaRia.Dimension
        Public DV10_CallWidthValue As Single
        ''' <summary>
        ''' Unlike the Free dimensions, D11 pairs with a String answer. Code reading dimension
        ''' values must therefore handle both Single and String value fields.
        ''' </summary>
        Public D11_SideliteCallWidth As WeltaRia.Dimension
        Public DV11_SideliteCallWidthAnswer As String
        Public D14_SideliteCallWidthFree As WeltaRia.Dimension
        Public DV14_SideliteCallWidthValue As Single
        ''' <summary>
        ''' D51 also pairs with a String answer, while D5 holds a Single value. The two are separate
        ''' slots despite the similar names.
        ''' </summary>
        Public D51_CallHeight As WeltaRia.Dimension
        Public DV51_CallHeightAnswer As String
        ''' <summary>
        ''' Panel width and height dimensions, each paired with a Single value.
        ''' </summary>
        Public D114_PanelWidthFree As WeltaRia.Dimension
        Public DV114_PanelWidthValue As Single
        Public D115_PanelHeightFree As WeltaRia.Dimension
        Public DV115_PanelHeightValue As Single
        ''' <summary>
        ''' Last field of the class. D131 and its Single value follow the same Free-dimension
        ''' pattern as D1.
        ''' </summary>
        Public D131_FrameWidthFree As WeltaRia.Dimension
        Public DV131_FrameWidthValue As Single
    End Class

End Class
