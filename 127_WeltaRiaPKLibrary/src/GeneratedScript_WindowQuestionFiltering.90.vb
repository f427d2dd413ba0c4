' Holds the per-window state that the question-filtering script keeps for one window: the window
' itself, its series, shape, product types and configuration, a pair of Boolean fields for each
' named condition, and a field for each question group, question and dimension the script works
' with. WindowInfo_WNF is a private nested class of GeneratedScript_WindowQuestionFiltering, which
' derives from NonCS_WindowQuestionFiltering, so only code inside that outer class can create or
' read it. No methods run here; each member is a public field that keeps its type default
' (Nothing, False or 0) until other code assigns it. A question whose reply is kept as a value
' gets a QV companion, String for listed answers and Single for free numeric ones, and dimensions
' follow the same rule with DV companions.
Imports WeltaRia
Imports WeltaRia.Interfaces

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    Partial Private Class WindowInfo_WNF
        ''' <summary>
        ''' The window the rest of the record describes. Nothing in this declaration assigns it, so
        ''' it keeps its default until the code that fills the record sets it.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Integer series identifier, defaulting to 0. It is separate from the text held in
        ''' sSeries, and nothing here keeps the two in step.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Shape of the window, typed as WindowTypes rather than held as text.
        ''' </summary>
        Public iShape As WindowTypes
        ''' <summary>
        ''' iPType and iBasePType share the ProductTypes type, so a product type and its base
        ''' product type can be compared directly without conversion.
        ''' </summary>
        Public iPType As ProductTypes
        Public iBasePType As ProductTypes
        ''' <summary>
        ''' Product configuration, typed as ProductConfigurations. It has no text twin, unlike the
        ''' product type fields that follow.
        ''' </summary>
        Public iPConf As ProductConfigurations
        ''' <summary>
        ''' Text forms of the product type and base product type, kept beside the typed iPType and
        ''' iBasePType. String fields start as Nothing. VB's = operator treats Nothing and an empty
        ''' string alike, but calling a member such as Length on Nothing throws.
        ''' </summary>
        Public sPType As String
        Public sBasePType As String
        ''' <summary>
        ''' Text form of the series, held beside iSeriesID. Like the other String fields, it starts
        ''' as Nothing.
        ''' </summary>
        Public sSeries As String

        ''' <summary>
        ''' From here on, each condition has two Boolean fields with the same suffix, one prefixed
        ''' CFNotSet_ and one prefixed CF_. Both default to False, so on a new record the two fields
        ''' of a pair never differ; any difference comes from later assignment. Adding a condition
        ''' means adding both fields with the matching suffix, as every pair here does.
        ''' </summary>
        Public CFNotSet_IsAssociatedWithCommon As Boolean
        Public CF_IsAssociatedWithCommon As Boolean

        ''' <summary>
        ''' The slab call width conditions are not declared in order: 30, 32, 34 and 36 come here,
        ''' then 42, 12, 29, 35, 28, 24 and 33 further down. Search by suffix rather than by
        ''' position.
        ''' </summary>
        Public CFNotSet_IsSlabCallWidth30 As Boolean
        Public CF_IsSlabCallWidth30 As Boolean

        Public CFNotSet_IsSlabCallWidth32 As Boolean
        Public CF_IsSlabCallWidth32 As Boolean

        Public CFNotSet_IsSlabCallWidth34 As Boolean
        Public CF_IsSlabCallWidth34 As Boolean

        Public CFNotSet_IsSlabCallWidth36 As Boolean
        Public CF_IsSlabCallWidth36 As Boolean

        ''' <summary>
        ''' The one call-height condition in the list, set apart from the many width conditions
        ''' around it.
        ''' </summary>
        Public CFNotSet_IsSlabCallHeight79 As Boolean
        Public CF_IsSlabCallHeight79 As Boolean

        ''' <summary>
        ''' Condition on the configuration. It is separate from the transom frame material question
        ''' and is linked to it by name only.
        ''' </summary>
        Public CFNotSet_ConfigHasTransom As Boolean
        Public CF_ConfigHasTransom As Boolean

        Public CFNotSet_IsDev As Boolean
        Public CF_IsDev As Boolean

        ''' <summary>
        ''' First of the fiberglass slab conditions. The multipoint-ready and reinforcement-ready
        ''' pairs come later; each is declared on its own.
        ''' </summary>
        Public CFNotSet_IsFiberglassSlabSizeAvailable As Boolean
        Public CF_IsFiberglassSlabSizeAvailable As Boolean

        Public CFNotSet_IsSlabCallWidth42 As Boolean
        Public CF_IsSlabCallWidth42 As Boolean

        Public CFNotSet_IsSlabCallWidth12 As Boolean
        Public CF_IsSlabCallWidth12 As Boolean

        ''' <summary>
        ''' First of the IsClientID pairs. There is one pair per suffix and each is a separate
        ''' field, so a new suffix needs a new pair rather than a value in an existing field.
        ''' </summary>
        Public CFNotSet_IsClientIDD1994 As Boolean
        Public CF_IsClientIDD1994 As Boolean

        ''' <summary>
        ''' Sidelite conditions. The sidelite questions they relate to by name sit in the
        ''' SidelitePanel group below.
        ''' </summary>
        Public CFNotSet_IsSideliteIsNonCustomDecorativeGlass As Boolean
        Public CF_IsSideliteIsNonCustomDecorativeGlass As Boolean

        Public CFNotSet_HasAnySidelitePanelAvailable As Boolean
        Public CF_HasAnySidelitePanelAvailable As Boolean

        ''' <summary>
        ''' Base product conditions. Together with IsBaseProductSlidingDoorSidelite and
        ''' IsBaseProduct2Plus2 further down, each names one base product kind in its own pair.
        ''' </summary>
        Public CFNotSet_IsBaseProductSlidingDoor As Boolean
        Public CF_IsBaseProductSlidingDoor As Boolean

        Public CFNotSet_IsBaseProductHingeDoor As Boolean
        Public CF_IsBaseProductHingeDoor As Boolean

        ''' <summary>
        ''' Condition pairs here cover construction (welded units, number wide, non-rectangular
        ''' shape). They are independent fields, and nothing here makes them mutually consistent.
        ''' </summary>
        Public CFNotSet_HasWeldedPVCUnits As Boolean
        Public CF_HasWeldedPVCUnits As Boolean

        Public CFNotSet_IsNumberWide1 As Boolean
        Public CF_IsNumberWide1 As Boolean

        Public CFNotSet_HasNonRectangle As Boolean
        Public CF_HasNonRectangle As Boolean

        ''' <summary>
        ''' Lower-case "is" prefix, unlike most neighbours. VB identifiers are case-insensitive, so
        ''' a reference in any casing resolves to this field.
        ''' </summary>
        Public CFNotSet_isStandardQuickShipDSAvailable As Boolean
        Public CF_isStandardQuickShipDSAvailable As Boolean

        Public CFNotSet_IsFiberglassSlabMultipointReady As Boolean
        Public CF_IsFiberglassSlabMultipointReady As Boolean

        Public CFNotSet_IsAnyGlassDecorative As Boolean
        Public CF_IsAnyGlassDecorative As Boolean

        ''' <summary>
        ''' Slab and glass conditions phrased as "any", as opposed to the single-width slab call
        ''' conditions.
        ''' </summary>
        Public CFNotSet_IsAnySlabNoble As Boolean
        Public CF_IsAnySlabNoble As Boolean

        ''' <summary>
        ''' First of the IsClientGroup pairs. More follow after the client-ID run, so group
        ''' conditions are not gathered in one place.
        ''' </summary>
        Public CFNotSet_IsClientGroupKENT As Boolean
        Public CF_IsClientGroupKENT As Boolean

        Public CFNotSet_IsSlabCallWidth29 As Boolean
        Public CF_IsSlabCallWidth29 As Boolean

        Public CFNotSet_IsSlabCallWidth35 As Boolean
        Public CF_IsSlabCallWidth35 As Boolean

        Public CFNotSet_IsSlabCallWidth28 As Boolean
        Public CF_IsSlabCallWidth28 As Boolean

        Public CFNotSet_IsSlabCallWidth24 As Boolean
        Public CF_IsSlabCallWidth24 As Boolean

        Public CFNotSet_IsFiberglassSlabReinforcementReady As Boolean
        Public CF_IsFiberglassSlabReinforcementReady As Boolean

        ''' <summary>
        ''' Narrow-slab condition, declared apart from the individual slab call width pairs.
        ''' </summary>
        Public CFNotSet_IsNarrowSlab As Boolean
        Public CF_IsNarrowSlab As Boolean

        ''' <summary>
        ''' The IsClientID pairs resume here and run for many lines, each with its own CFNotSet_ and
        ''' CF_ fields.
        ''' </summary>
        Public CFNotSet_IsClientIDH1716 As Boolean
        Public CF_IsClientIDH1716 As Boolean

        Public CFNotSet_IsClientIDG1494 As Boolean
        Public CF_IsClientIDG1494 As Boolean

        Public CFNotSet_IsClientIDM2525 As Boolean
        Public CF_IsClientIDM2525 As Boolean

        Public CFNotSet_IsClientIDV1047 As Boolean
        Public CF_IsClientIDV1047 As Boolean

        Public CFNotSet_IsClientIDL1509 As Boolean
        Public CF_IsClientIDL1509 As Boolean

        Public CFNotSet_IsClientIDA2040 As Boolean
        Public CF_IsClientIDA2040 As Boolean

        Public CFNotSet_IsClientIDS0000 As Boolean
        Public CF_IsClientIDS0000 As Boolean

        Public CFNotSet_IsClientIDS0002 As Boolean
        Public CF_IsClientIDS0002 As Boolean

        Public CFNotSet_IsClientIDC1450 As Boolean
        Public CF_IsClientIDC1450 As Boolean

        Public CFNotSet_IsClientIDS1446 As Boolean
        Public CF_IsClientIDS1446 As Boolean

        Public CFNotSet_IsClientIDS1447 As Boolean
        Public CF_IsClientIDS1447 As Boolean

        Public CFNotSet_IsClientIDA1060 As Boolean
        Public CF_IsClientIDA1060 As Boolean

        Public CFNotSet_IsClientIDW1212 As Boolean
        Public CF_IsClientIDW1212 As Boolean

        Public CFNotSet_IsClientIDC4201 As Boolean
        Public CF_IsClientIDC4201 As Boolean

        Public CFNotSet_IsClientIDB1075 As Boolean
        Public CF_IsClientIDB1075 As Boolean

        ''' <summary>
        ''' IsClientIDA3070 through IsClientIDA3076 are seven pairs with consecutive suffixes. They
        ''' are still separate fields, so a range check over them has to touch each pair.
        ''' </summary>
        Public CFNotSet_IsClientIDA3070 As Boolean
        Public CF_IsClientIDA3070 As Boolean

        Public CFNotSet_IsClientIDA3071 As Boolean
        Public CF_IsClientIDA3071 As Boolean

        Public CFNotSet_IsClientIDA3072 As Boolean
        Public CF_IsClientIDA3072 As Boolean

        Public CFNotSet_IsClientIDA3073 As Boolean
        Public CF_IsClientIDA3073 As Boolean

        Public CFNotSet_IsClientIDA3074 As Boolean
        Public CF_IsClientIDA3074 As Boolean

        Public CFNotSet_IsClientIDA3075 As Boolean
        Public CF_IsClientIDA3075 As Boolean

        Public CFNotSet_IsClientIDA3076 As Boolean
        Public CF_IsClientIDA3076 As Boolean

        Public CFNotSet_IsClientIDN3390 As Boolean
        Public CF_IsClientIDN3390 As Boolean

        Public CFNotSet_IsSlabCallWidth33 As Boolean
        Public CF_IsSlabCallWidth33 As Boolean

        ''' <summary>
        ''' The suffix lacks the "ID" that most neighbouring client pairs carry, so a search for
        ''' IsClientID misses it. IsClientSliderUSD2016 further down is the same.
        ''' </summary>
        Public CFNotSet_IsClientH2015 As Boolean
        Public CF_IsClientH2015 As Boolean

        Public CFNotSet_IsClientIDR1101 As Boolean
        Public CF_IsClientIDR1101 As Boolean

        ''' <summary>
        ''' Second run of IsClientGroup pairs, continuing those declared earlier.
        ''' </summary>
        Public CFNotSet_IsClientGroupHOME As Boolean
        Public CF_IsClientGroupHOME As Boolean

        Public CFNotSet_IsClientGroupBMR As Boolean
        Public CF_IsClientGroupBMR As Boolean

        Public CFNotSet_IsClientGroupILDCO As Boolean
        Public CF_IsClientGroupILDCO As Boolean

        Public CFNotSet_IsClientGroupTIMBR As Boolean
        Public CF_IsClientGroupTIMBR As Boolean

        Public CFNotSet_IsClientGroupCASTLE As Boolean
        Public CF_IsClientGroupCASTLE As Boolean

        Public CFNotSet_IsClientGroupSytetec As Boolean
        Public CF_IsClientGroupSytetec As Boolean

        Public CFNotSet_IsClientIDD2660 As Boolean
        Public CF_IsClientIDD2660 As Boolean

        Public CFNotSet_IsClientIDQ1100 As Boolean
        Public CF_IsClientIDQ1100 As Boolean

        ''' <summary>
        ''' Written in upper case, as ISSELECTEDPARTSERVICE is later. Case does not matter to VB, so
        ''' other spellings in calling code still bind here.
        ''' </summary>
        Public CFNotSet_ISUSACLIENTONCADPRICELIST As Boolean
        Public CF_ISUSACLIENTONCADPRICELIST As Boolean

        ''' <summary>
        ''' An exact-width condition for sliders, named apart from the slab call width pairs.
        ''' </summary>
        Public CFNotSet_IsSliderExactWidth8 As Boolean
        Public CF_IsSliderExactWidth8 As Boolean

        Public CFNotSet_IsClientGroupHuttig As Boolean
        Public CF_IsClientGroupHuttig As Boolean

        Public CFNotSet_IsClientIDA9615 As Boolean
        Public CF_IsClientIDA9615 As Boolean

        ''' <summary>
        ''' Lower-case "is" prefix, as with isStandardQuickShipDSAvailable above.
        ''' </summary>
        Public CFNotSet_isCustomEmbossedGardenPanelAvailable As Boolean
        Public CF_isCustomEmbossedGardenPanelAvailable As Boolean

        Public CFNotSet_IsBaseProductSlidingDoorSidelite As Boolean
        Public CF_IsBaseProductSlidingDoorSidelite As Boolean

        Public CFNotSet_HasAnyMulledDSSidelites As Boolean
        Public CF_HasAnyMulledDSSidelites As Boolean

        Public CFNotSet_IsClientSliderUSD2016 As Boolean
        Public CF_IsClientSliderUSD2016 As Boolean

        Public CFNotSet_IsClientIDB6045 As Boolean
        Public CF_IsClientIDB6045 As Boolean

        Public CFNotSet_IsBaseProduct2Plus2 As Boolean
        Public CF_IsBaseProduct2Plus2 As Boolean

        Public CFNotSet_IsTexturedGlassAvailableBySize As Boolean
        Public CF_IsTexturedGlassAvailableBySize As Boolean

        ''' <summary>
        ''' Four pairs, one per side (bottom, left, right, top), in the same order as the PrepforBM
        ''' questions Q361 to Q364 in the Frame group.
        ''' </summary>
        Public CFNotSet_IsDirectSetMulledOnBottom As Boolean
        Public CF_IsDirectSetMulledOnBottom As Boolean

        Public CFNotSet_IsDirectSetMulledOnLeft As Boolean
        Public CF_IsDirectSetMulledOnLeft As Boolean

        Public CFNotSet_IsDirectSetMulledOnRight As Boolean
        Public CF_IsDirectSetMulledOnRight As Boolean

        Public CFNotSet_IsDirectSetMulledOnTop As Boolean
        Public CF_IsDirectSetMulledOnTop As Boolean

        ''' <summary>
        ''' These pairs are named after questions declared below in ColorFinish: exterior colour,
        ''' kick panel colours, frame paint and stopper colours, glass moulding paint and slab
        ''' standard colour. The link is by name only; nothing in the declarations ties a pair to a
        ''' question field.
        ''' </summary>
        Public CFNotSet_QuestionVisibleAndValueExterior_Color As Boolean
        Public CF_QuestionVisibleAndValueExterior_Color As Boolean

        Public CFNotSet_QuestionVisibleExterior_Kick_Panel_Color As Boolean
        Public CF_QuestionVisibleExterior_Kick_Panel_Color As Boolean

        Public CFNotSet_QuestionVisibleInterior_Color As Boolean
        Public CF_QuestionVisibleInterior_Color As Boolean

        Public CFNotSet_QuestionVisibleInterior_Kick_Panel_Color As Boolean
        Public CF_QuestionVisibleInterior_Kick_Panel_Color As Boolean

        Public CFNotSet_QuestionVisibleAndValueExterior_Frame_Paint_Colors As Boolean
        Public CF_QuestionVisibleAndValueExterior_Frame_Paint_Colors As Boolean

        Public CFNotSet_QuestionVisibleExterior_Frame_Stopper_Color As Boolean
        Public CF_QuestionVisibleExterior_Frame_Stopper_Color As Boolean

        Public CFNotSet_QuestionVisibleExterior_Glass_Moulding_Paint_Color As Boolean
        Public CF_QuestionVisibleExterior_Glass_Moulding_Paint_Color As Boolean

        Public CFNotSet_QuestionVisibleExterior_Slab_Standard_Color As Boolean
        Public CF_QuestionVisibleExterior_Slab_Standard_Color As Boolean

        Public CFNotSet_IsClientIDA8000 As Boolean
        Public CF_IsClientIDA8000 As Boolean

        Public CFNotSet_ISSELECTEDPARTSERVICE As Boolean
        Public CF_ISSELECTEDPARTSERVICE As Boolean

        ''' <summary>
        ''' Last condition pair. The question groups start after it.
        ''' </summary>
        Public CFNotSet_DoesDoorContainAnyGlassAndMoulding As Boolean
        Public CF_DoesDoorContainAnyGlassAndMoulding As Boolean

        ''' <summary>
        ''' Numbers in group, question and dimension names interleave (Group1, Q2, Group13, Q14,
        ''' Q15, D16, Group17), so a number does not tell which group a question belongs to.
        ''' Q15_UnitType follows Q14_Frame, and Q22_UnitType follows Group21_Parts. Group membership
        ''' is shown by the middle name segment and by where the field is declared.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Questions without a QV companion, like this one, keep only the Question object. Any
        ''' reply has to be read from that object, because no copy of it is stored in this record.
        ''' </summary>
        Public Q2_UnitType_Liquidation As Question
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As Question
        ''' <summary>
        ''' String copy of the reply to the question just above. Q fields with a QV partner hold
        ''' both the Question and its text answer, which starts as Nothing.
        ''' </summary>
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Q4_UnitType_QCByManager As Question
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        Public Q6_UnitType_SchedulingPriority As Question
        Public Q7_UnitType_RepairReship As Question
        Public Q8_UnitType_TemplateRequired As Question
        Public Q9_UnitType_DrawingSuppliedbyCustomer As Question
        Public Q10_UnitType_CommodityDoor As Question
        Public QV10_UnitType_CommodityDoorAnswer As String
        Public Q11_UnitType_ShipEarly As Question
        Public Q12_UnitType_UnitTag As Question
        ''' <summary>
        ''' Two questions share the SlabMaterial name. Only Q22, the later-numbered one, has a
        ''' captured answer, so slab material as text is read from QV22 and not from Q15.
        ''' </summary>
        Public Q15_UnitType_SlabMaterial As Question
        Public Q22_UnitType_SlabMaterial As Question
        Public QV22_UnitType_SlabMaterialAnswer As String
        Public Q28_UnitType_MastergrainFrame As Question
        ''' <summary>
        ''' Fiberglass manufacturer and texture each have a captured String answer. The slab and
        ''' sidelite manufacturer questions in the panel groups are separate fields.
        ''' </summary>
        Public Q29_UnitType_FiberglassDoorManufacturer As Question
        Public QV29_UnitType_FiberglassDoorManufacturerAnswer As String
        Public Q30_UnitType_FiberglassDoorTexture As Question
        Public QV30_UnitType_FiberglassDoorTextureAnswer As String
        ''' <summary>
        ''' Same-name pair: only Q35, the later-numbered question, has a String answer.
        ''' </summary>
        Public Q34_UnitType_DirectSetSideliteOptions As Question
        Public Q35_UnitType_DirectSetSideliteOptions As Question
        Public QV35_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q47_UnitType_MullingConstructionMethod As Question
        Public QV47_UnitType_MullingConstructionMethodAnswer As String
        ''' <summary>
        ''' OperationVenting (Q49, Q53) and ConfigurationOperationVenting (Q50, Q52) interleave by
        ''' number. Answers are captured only on Q52 and Q53.
        ''' </summary>
        Public Q49_UnitType_OperationVenting As Question
        Public Q50_UnitType_ConfigurationOperationVenting As Question
        Public Q51_UnitType_SwingOrientation As Question
        Public QV51_UnitType_SwingOrientationAnswer As String
        Public Q52_UnitType_ConfigurationOperationVenting As Question
        Public QV52_UnitType_ConfigurationOperationVentingAnswer As String
        Public Q53_UnitType_OperationVenting As Question
        Public QV53_UnitType_OperationVentingAnswer As String
        ''' <summary>
        ''' Fire-rated door question with a captured answer. No CF pair in this record is named for
        ''' it.
        ''' </summary>
        Public Q54_UnitType_FireRatedDoor As Question
        Public QV54_UnitType_FireRatedDoorAnswer As String
        ''' <summary>
        ''' Although named for a height, this is held as a Question with no Single value, unlike the
        ''' FreeNumeric questions elsewhere.
        ''' </summary>
        Public Q64_UnitType_HeightofMullPostFloortoCenterofMullPost As Question
        ''' <summary>
        ''' Q28 and Q69 share the MastergrainFrame name; only Q69 has a captured answer.
        ''' </summary>
        Public Q69_UnitType_MastergrainFrame As Question
        Public QV69_UnitType_MastergrainFrameAnswer As String
        Public Q72_UnitType_TopliteInstallation As Question
        Public Q101_UnitType_AssembledSidelite As Question
        Public Q103_UnitType_AluminiumPostShape As Question
        Public Q104_UnitType_ProductBranding As Question
        Public QV104_UnitType_ProductBrandingAnswer As String
        Public Q254_UnitType_ShippingMethod As Question
        ''' <summary>
        ''' Assembly appears twice, as Q259 and Q302 below. Only Q302 carries a String answer.
        ''' </summary>
        Public Q259_UnitType_Assembly As Question
        Public Q261_UnitType_DisableInventoryMode As Question
        Public Q264_UnitType_SliderPanelSets As Question
        Public QV264_UnitType_SliderPanelSetsAnswer As String
        Public Q278_UnitType_OperatingPanelExteriorView As Question
        Public QV278_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Q302_UnitType_Assembly As Question
        Public QV302_UnitType_AssemblyAnswer As String
        ''' <summary>
        ''' Price list override with a captured String answer. It is a separate field from the
        ''' ISUSACLIENTONCADPRICELIST condition pair.
        ''' </summary>
        Public Q339_UnitType_PriceListOverride As Question
        Public QV339_UnitType_PriceListOverrideAnswer As String
        ''' <summary>
        ''' SKU, UPC, lead time, pricebook, demo and project questions have no QV companions, so
        ''' their replies live only in the Question objects.
        ''' </summary>
        Public Q355_UnitType_InternalProductSKU As Question
        Public Q356_UnitType_GroupUPC As Question
        Public Q432_UnitType_ProductionLeadTime As Question
        Public Q433_UnitType_LeadTimeCodes As Question
        Public Q434_UnitType_ClientPricebookSetting As Question
        Public Q444_UnitType_DemoDoor As Question
        Public Q446_UnitType_DoorForProject As Question

        ''' <summary>
        ''' Largest group in the record. Many of its questions come in same-name pairs, and where
        ''' one of them has an answer field it is the later-numbered one in each case here, for
        ''' example Q14 and Q92 for SillType.
        ''' </summary>
        Public Group13_Frame As QuestionGroup
        Public Q14_Frame_SillType As Question
        Public Q27_Frame_TransomFrameMaterial As Question
        Public QV27_Frame_TransomFrameMaterialAnswer As String
        ''' <summary>
        ''' ExteriorFrameMaterial appears as Q31 and Q68; only Q68 keeps a String answer.
        ''' </summary>
        Public Q31_Frame_ExteriorFrameMaterial As Question
        Public Q68_Frame_ExteriorFrameMaterial As Question
        Public QV68_Frame_ExteriorFrameMaterialAnswer As String
        Public Q73_Frame_Weatherstrip As Question
        ''' <summary>
        ''' Q74 and Q81 share this name; only Q81 has an answer. That answer is a String, not the
        ''' Single used by FreeNumeric questions.
        ''' </summary>
        Public Q74_Frame_CustomExteriorJambExtensionWidth As Question
        Public Q75_Frame_OtherJambExtensionWidth As Question
        Public QV75_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary>
        ''' Jamb width is held two ways: Q76 with a listed String answer, and Q119 as a FreeNumeric
        ''' question with a Single value. Both fields exist together, and nothing here chooses
        ''' between them.
        ''' </summary>
        Public Q76_Frame_JambWidth As Question
        Public QV76_Frame_JambWidthAnswer As String
        ''' <summary>
        ''' Custom jamb overall width also has a FreeNumeric twin, Q88, whose value is a Single.
        ''' </summary>
        Public Q77_Frame_CustomJambOverallWidth As Question
        Public Q78_Frame_CustomInteriorJambExtensionWidth As Question
        ''' <summary>
        ''' Base jamb depth likewise pairs the listed Q79 String answer with Q106 FreeNumeric and
        ''' its Single value.
        ''' </summary>
        Public Q79_Frame_BaseJambDepth As Question
        Public QV79_Frame_BaseJambDepthAnswer As String
        Public Q80_Frame_InteriorJambExtensionApplicationMethod As Question
        Public Q81_Frame_CustomExteriorJambExtensionWidth As Question
        Public QV81_Frame_CustomExteriorJambExtensionWidthAnswer As String
        Public Q82_Frame_FrameThickness As Question
        Public QV82_Frame_FrameThicknessAnswer As String
        ''' <summary>
        ''' Custom exterior jamb extension depth is captured only through its FreeNumeric twin Q87
        ''' and the Single QV87. Q83 itself has no answer field.
        ''' </summary>
        Public Q83_Frame_CustomExteriorJambExtensionDepth As Question
        Public Q84_Frame_WoodExtensionType As Question
        Public Q85_Frame_PVCMultipurposemoulding As Question
        Public QV85_Frame_PVCMultipurposemouldingAnswer As String
        Public Q86_Frame_PrepGrooveFrameforBrick As Question
        Public QV86_Frame_PrepGrooveFrameforBrickAnswer As String
        Public Q87_Frame_CustomExteriorJambExtensionDepthFreeNumeric As Question
        ''' <summary>
        ''' Every FreeNumeric question declared in this record pairs with a Single FloatValue rather
        ''' than a String answer. A Single defaults to 0, the same as an entered zero, and keeps
        ''' about seven significant digits.
        ''' </summary>
        Public QV87_Frame_CustomExteriorJambExtensionDepthFloatValue As Single
        Public Q88_Frame_CustomJambOverallWidthFreeNumeric As Question
        Public QV88_Frame_CustomJambOverallWidthFloatValue As Single
        Public Q90_Frame_InteriorPostMaterial As Question
        Public Q91_Frame_Weatherstrip As Question
        Public QV91_Frame_WeatherstripAnswer As String
        ''' <summary>
        ''' Second SillType question. Q14 in the same group has the same name but no captured
        ''' answer.
        ''' </summary>
        Public Q92_Frame_SillType As Question
        Public QV92_Frame_SillTypeAnswer As String
        Public Q93_Frame_ThermalBreakColor As Question
        ''' <summary>
        ''' BrickmouldorNailFin appears as Q94 and Q98; only Q98 keeps a String answer.
        ''' </summary>
        Public Q94_Frame_BrickmouldorNailFin As Question
        Public Q96_Frame_PrepFrameforStormDoor As Question
        Public QV96_Frame_PrepFrameforStormDoorAnswer As String
        Public Q97_Frame_InteriorFrameMaterial As Question
        Public QV97_Frame_InteriorFrameMaterialAnswer As String
        Public Q98_Frame_BrickmouldorNailFin As Question
        Public QV98_Frame_BrickmouldorNailFinAnswer As String
        ''' <summary>
        ''' BrickmouldInstallation repeats later as Q316, which is the one with a captured answer.
        ''' </summary>
        Public Q99_Frame_BrickmouldInstallation As Question
        Public Q100_Frame_WoodExtensionType As Question
        Public QV100_Frame_WoodExtensionTypeAnswer As String
        Public Q102_Frame_PrepBrickmouldforStormDoor As Question
        Public Q105_Frame_Prepforbrickdimension As Question
        Public Q106_Frame_BaseJambDepthFreeNumeric As Question
        Public QV106_Frame_BaseJambDepthFloatValue As Single
        Public Q107_Frame_SillFinish As Question
        Public QV107_Frame_SillFinishAnswer As String
        ''' <summary>
        ''' Horn length has a String answer. The tip-to-tip length question that follows has none.
        ''' </summary>
        Public Q108_Frame_SillHornLength As Question
        Public QV108_Frame_SillHornLengthAnswer As String
        Public Q109_Frame_SillwHornLengthtiptotip As Question
        ''' <summary>
        ''' Three sill depth questions: Q110 and Q120 share a name and only Q120 keeps an answer,
        ''' while the handicapped and base depths Q111 and Q121 are separate questions with no
        ''' answer field.
        ''' </summary>
        Public Q110_Frame_SillDepth As Question
        Public Q111_Frame_HandicappedSillDepth As Question
        ''' <summary>
        ''' Three same-name pairs follow in a row (Q112 and Q113, Q114 and Q115, Q116 and Q117), and
        ''' in each pair only the second has a String answer. Q118 adds a custom length with no
        ''' answer field.
        ''' </summary>
        Public Q112_Frame_SillExtendedtositbrickmould As Question
        Public Q113_Frame_SillExtendedtositbrickmould As Question
        Public QV113_Frame_SillExtendedtositbrickmouldAnswer As String
        Public Q114_Frame_SillExtension As Question
        Public Q115_Frame_SillExtension As Question
        Public QV115_Frame_SillExtensionAnswer As String
        Public Q116_Frame_SillExtensionLength As Question
        Public Q117_Frame_SillExtensionLength As Question
        Public QV117_Frame_SillExtensionLengthAnswer As String
        Public Q118_Frame_CustomSillExtensionLength As Question
        Public Q119_Frame_JambWidthFreeNumeric As Question
        Public QV119_Frame_JambWidthFloatValue As Single
        Public Q120_Frame_SillDepth As Question
        Public QV120_Frame_SillDepthAnswer As String
        Public Q121_Frame_BaseSillDepth As Question
        Public Q253_Frame_WeatherstripColor As Question
        Public Q255_Frame_BrickmouldSize As Question
        ''' <summary>
        ''' Complete door is declared in the Frame group and carries a captured answer.
        ''' </summary>
        Public Q265_Frame_CompleteDoor As Question
        Public QV265_Frame_CompleteDoorAnswer As String
        ''' <summary>
        ''' LumaFrameVintage and LumaExtensionMaterial each appear twice (Q296 and Q313, Q312 and
        ''' Q351). The answers sit on Q313 and Q351.
        ''' </summary>
        Public Q296_Frame_LumaFrameVintage As Question
        Public Q312_Frame_LumaExtensionMaterial As Question
        Public Q313_Frame_LumaFrameVintage As Question
        Public QV313_Frame_LumaFrameVintageAnswer As String
        Public Q314_Frame_InteriorPVCJTrim34 As Question
        ''' <summary>
        ''' AnodizedSillExtension appears as Q315 and Q320; only Q320 has a captured answer.
        ''' </summary>
        Public Q315_Frame_AnodizedSillExtension As Question
        Public Q316_Frame_BrickmouldInstallation As Question
        Public QV316_Frame_BrickmouldInstallationAnswer As String
        Public Q317_Frame_LumaExteriorFrameExtension As Question
        Public QV317_Frame_LumaExteriorFrameExtensionAnswer As String
        Public Q320_Frame_AnodizedSillExtension As Question
        Public QV320_Frame_AnodizedSillExtensionAnswer As String
        Public Q321_Frame_SillProtector As Question
        Public Q351_Frame_LumaExtensionMaterial As Question
        Public QV351_Frame_LumaExtensionMaterialAnswer As String
        ''' <summary>
        ''' PrepTopliteforBrickmould appears as Q359 and Q360; QV360 holds the answer.
        ''' </summary>
        Public Q359_Frame_PrepTopliteforBrickmould As Question
        Public Q360_Frame_PrepTopliteforBrickmould As Question
        Public QV360_Frame_PrepTopliteforBrickmouldAnswer As String
        ''' <summary>
        ''' One prep question per side, in the order bottom, left, right, top, matching the
        ''' IsDirectSetMulledOn condition pairs.
        ''' </summary>
        Public Q361_Frame_PrepforBMBottom As Question
        Public Q362_Frame_PrepforBMLeft As Question
        Public Q363_Frame_PrepforBMRight As Question
        Public Q364_Frame_PrepforBMTop As Question
        ''' <summary>
        ''' Second InteriorPostMaterial question. Q90 earlier has the same name but no captured
        ''' answer.
        ''' </summary>
        Public Q385_Frame_InteriorPostMaterial As Question
        Public QV385_Frame_InteriorPostMaterialAnswer As String
        Public Q417_Frame_VerticalComponentNeeded As Question
        Public Q418_Frame_HorizontalComponentNeeded As Question
        Public Q419_Frame_PolyflexStrip As Question
        ''' <summary>
        ''' Brickmould tip-to-tip width has a FreeNumeric twin, Q431, with a Single value. The
        ''' height question has no numeric twin.
        ''' </summary>
        Public Q429_Frame_BrickmouldWidthtiptotip As Question
        Public Q430_Frame_BrickmouldHeighttiptotip As Question
        Public Q431_Frame_BrickmouldWidthtiptotipFreeNumeric As Question
        Public QV431_Frame_BrickmouldWidthtiptotipFloatValue As Single

        ''' <summary>
        ''' Glass group. The exterior and interior panel questions mirror each other question for
        ''' question.
        ''' </summary>
        Public Group17_Glass As QuestionGroup
        Public Q18_Glass_GlassType As Question
        Public QV18_Glass_GlassTypeAnswer As String
        Public Q277_Glass_GlazingMethod As Question
        Public Q279_Glass_GlazingMethod As Question
        Public QV279_Glass_GlazingMethodAnswer As String
        ''' <summary>
        ''' Thickness questions exist per panel side (exterior Q281, interior Q282), with no
        ''' captured answers.
        ''' </summary>
        Public Q280_Glass_GlassStrength As Question
        Public Q281_Glass_ExteriorPanelGlassThickness As Question
        Public Q282_Glass_InteriorPanelGlassThickness As Question
        ''' <summary>
        ''' Exterior panel glass type appears as Q283 and Q287, with purchasing questions Q284 and
        ''' Q285 numbered between them. The answers sit on Q285 and Q287.
        ''' </summary>
        Public Q283_Glass_ExteriorPanelGlassType As Question
        Public Q284_Glass_ExteriorPanelGlassPurchasing As Question
        Public Q285_Glass_ExteriorPanelGlassPurchasing As Question
        Public QV285_Glass_ExteriorPanelGlassPurchasingAnswer As String
        Public Q286_Glass_ExteriorPanelGlassScrapAmount As Question
        Public Q287_Glass_ExteriorPanelGlassType As Question
        Public QV287_Glass_ExteriorPanelGlassTypeAnswer As String
        ''' <summary>
        ''' Interior panel questions repeat the exterior layout: type as Q288 and Q292, purchasing
        ''' as Q289 and Q290, with answers on Q290 and Q292.
        ''' </summary>
        Public Q288_Glass_InteriorPanelGlassType As Question
        Public Q289_Glass_InteriorPanelGlassPurchasing As Question
        Public Q290_Glass_InteriorPanelGlassPurchasing As Question
        Public QV290_Glass_InteriorPanelGlassPurchasingAnswer As String
        Public Q291_Glass_InteriorPanelGlassScrapAmount As Question
        Public Q292_Glass_InteriorPanelGlassType As Question
        Public QV292_Glass_InteriorPanelGlassTypeAnswer As String
        ''' <summary>
        ''' Glass questions not tied to a panel side: vintage, general purchasing (answer on Q298),
        ''' scrap amount and custom colour type.
        ''' </summary>
        Public Q293_Glass_DMAGlassVintage As Question
        Public Q297_Glass_GlassPurchasing As Question
        Public Q298_Glass_GlassPurchasing As Question
        Public QV298_Glass_GlassPurchasingAnswer As String
        Public Q299_Glass_GlassScrapAmount As Question
        Public Q301_Glass_CustomColorType As Question

        ''' <summary>
        ''' Hardware group. Several early questions have later same-name twins that hold the answer:
        ''' LockType Q20 and Q324, PeepSite Q58 and Q220, MailSlot Q59 and Q227, DoorKnocker Q60 and
        ''' Q218, BoreRequirements Q61 and Q199, Level40SecurityPackage Q70 and Q237.
        ''' </summary>
        Public Group19_Hardware As QuestionGroup
        Public Q20_Hardware_LockType As Question
        Public Q41_Hardware_SlabPrepforDoorCloserPanicBar As Question
        Public Q58_Hardware_PeepSite As Question
        Public Q59_Hardware_MailSlot As Question
        Public Q60_Hardware_DoorKnocker As Question
        Public Q61_Hardware_BoreRequirements As Question
        Public Q70_Hardware_Level40SecurityPackage As Question
        ''' <summary>
        ''' Strike option has no twin and no captured answer.
        ''' </summary>
        Public Q71_Hardware_StrikeOption As Question
        Public Q163_Hardware_HardwareType As Question
        Public QV163_Hardware_HardwareTypeAnswer As String
        ''' <summary>
        ''' HingeType appears as Q192 and Q194; only Q194 has an answer.
        ''' </summary>
        Public Q192_Hardware_HingeType As Question
        Public Q193_Hardware_HingesonSidelite As Question
        Public QV193_Hardware_HingesonSideliteAnswer As String
        Public Q194_Hardware_HingeType As Question
        Public QV194_Hardware_HingeTypeAnswer As String
        Public Q195_Hardware_FinialTypeBallBearingHingesOnly As Question
        ''' <summary>
        ''' BoreHeight appears as Q196 and Q197, and only Q197 keeps an answer. Q198 for a custom
        ''' height has no answer field.
        ''' </summary>
        Public Q196_Hardware_BoreHeight As Question
        Public Q197_Hardware_BoreHeight As Question
        Public QV197_Hardware_BoreHeightAnswer As String
        Public Q198_Hardware_CustomBoreHeight As Question
        Public Q199_Hardware_BoreRequirements As Question
        Public QV199_Hardware_BoreRequirementsAnswer As String
        Public Q200_Hardware_BoreBackset As Question
        Public QV200_Hardware_BoreBacksetAnswer As String
        ''' <summary>
        ''' SemiActivePanelBoreRequirements repeats as Q202, which holds the answer.
        ''' </summary>
        Public Q201_Hardware_SemiActivePanelBoreRequirements As Question
        Public Q202_Hardware_SemiActivePanelBoreRequirements As Question
        Public QV202_Hardware_SemiActivePanelBoreRequirementsAnswer As String
        ''' <summary>
        ''' Handle and deadbolt diameters share one layout: a same-name pair whose second question
        ''' keeps the answer (Q204, Q207), then an "Other" question with no answer field (Q205,
        ''' Q208).
        ''' </summary>
        Public Q203_Hardware_Handlediameter As Question
        Public Q204_Hardware_Handlediameter As Question
        Public QV204_Hardware_HandlediameterAnswer As String
        Public Q205_Hardware_OtherHandleDiameter As Question
        Public Q206_Hardware_Deadboltdiameter As Question
        Public Q207_Hardware_Deadboltdiameter As Question
        Public QV207_Hardware_DeadboltdiameterAnswer As String
        Public Q208_Hardware_OtherDeadboltDiameter As Question
        Public Q209_Hardware_CentertoCenterdistanceinches As Question
        ''' <summary>
        ''' Multipoint handle type keeps a String answer; its finish and model questions do not.
        ''' </summary>
        Public Q210_Hardware_MultiPointHandleType As Question
        Public QV210_Hardware_MultiPointHandleTypeAnswer As String
        Public Q211_Hardware_MultiPointHandleFinish As Question
        Public Q212_Hardware_MultiPointHandleModel As Question
        ''' <summary>
        ''' CustomDummyHandle appears as Q213 and Q214, answer on Q214; the size question that
        ''' follows has none.
        ''' </summary>
        Public Q213_Hardware_CustomDummyHandle As Question
        Public Q214_Hardware_CustomDummyHandle As Question
        Public QV214_Hardware_CustomDummyHandleAnswer As String
        Public Q215_Hardware_CustomDummyHandleSize As Question
        ''' <summary>
        ''' KeyedAlike keeps an answer, while KeyedAlikewith further down (Q344) does not.
        ''' </summary>
        Public Q216_Hardware_KeyedAlike As Question
        Public QV216_Hardware_KeyedAlikeAnswer As String
        Public Q217_Hardware_PrepWoodFrameforSecurityPlate As Question
        Public Q218_Hardware_DoorKnocker As Question
        Public QV218_Hardware_DoorKnockerAnswer As String
        Public Q219_Hardware_DoorKnockerQuantity As Question
        Public Q220_Hardware_PeepSite As Question
        Public QV220_Hardware_PeepSiteAnswer As String
        ''' <summary>
        ''' PeepLocation appears as Q221 and Q222, answer on Q222. The viewer location, diameter and
        ''' quantity questions that follow have no answer fields.
        ''' </summary>
        Public Q221_Hardware_PeepLocation As Question
        Public Q222_Hardware_PeepLocation As Question
        Public QV222_Hardware_PeepLocationAnswer As String
        Public Q223_Hardware_DoorViewerLocationfromTopofSlab As Question
        Public Q224_Hardware_PeepDiameter As Question
        Public Q225_Hardware_DoorViewerLocationfromLeftEdgeofSlab As Question
        Public Q226_Hardware_PeepQuantity As Question
        Public Q227_Hardware_MailSlot As Question
        Public QV227_Hardware_MailSlotAnswer As String
        ''' <summary>
        ''' MailSlotCenteredabouttheWidth appears as Q228 and Q229, answer on Q229. The offset, size
        ''' and panel number questions after it have none.
        ''' </summary>
        Public Q228_Hardware_MailSlotCenteredabouttheWidth As Question
        Public Q229_Hardware_MailSlotCenteredabouttheWidth As Question
        Public QV229_Hardware_MailSlotCenteredabouttheWidthAnswer As String
        Public Q230_Hardware_LeftofSlabtoLeftEdgeofSlotInches As Question
        Public Q231_Hardware_TopofSlabtoTopEdgeofSlotInches As Question
        Public Q232_Hardware_MailSlotWidth As Question
        Public Q233_Hardware_MailSlotHeight As Question
        Public Q234_Hardware_MailSlotPanelNumber As Question
        Public Q235_Hardware_DrHahnMailbox As Question
        Public Q236_Hardware_PrepSlabforLatchPlate As Question
        Public Q237_Hardware_Level40SecurityPackage As Question
        Public QV237_Hardware_Level40SecurityPackageAnswer As String
        ''' <summary>
        ''' PullBarStyle appears as Q238 and Q241; only Q241 keeps an answer, and colour and length
        ''' have none.
        ''' </summary>
        Public Q238_Hardware_PullBarStyle As Question
        Public Q239_Hardware_PullBarColor As Question
        Public Q240_Hardware_PullBarLength As Question
        Public Q241_Hardware_PullBarStyle As Question
        Public QV241_Hardware_PullBarStyleAnswer As String
        ''' <summary>
        ''' Second PrepWoodFrameforSecurityPlate question. Q217 shares its name, but only this one
        ''' has an answer.
        ''' </summary>
        Public Q242_Hardware_PrepWoodFrameforSecurityPlate As Question
        Public QV242_Hardware_PrepWoodFrameforSecurityPlateAnswer As String
        Public Q243_Hardware_FrameDeadboltPrep As Question
        ''' <summary>
        ''' Lock type and lock colour both keep String answers. Custom lock colour (Q343) has none.
        ''' </summary>
        Public Q324_Hardware_LockType As Question
        Public QV324_Hardware_LockTypeAnswer As String
        Public Q328_Hardware_LockColor As Question
        Public QV328_Hardware_LockColorAnswer As String
        Public Q337_Hardware_LumaExteriorHandleColor As Question
        Public Q338_Hardware_LumaInteriorHandleColor As Question
        ''' <summary>
        ''' KeyedOption appears as Q341 and Q345, and SecurityBar as Q346 and Q349. Answers are kept
        ''' on Q345 and Q349.
        ''' </summary>
        Public Q341_Hardware_KeyedOption As Question
        Public Q342_Hardware_Footlock As Question
        Public Q343_Hardware_CustomLockColor As Question
        Public Q344_Hardware_KeyedAlikewith As Question
        Public Q345_Hardware_KeyedOption As Question
        Public QV345_Hardware_KeyedOptionAnswer As String
        Public Q346_Hardware_SecurityBar As Question
        Public Q347_Hardware_SliderHandleHeight As Question
        Public Q348_Hardware_CutPanelHandle As Question
        Public Q349_Hardware_SecurityBar As Question
        Public QV349_Hardware_SecurityBarAnswer As String
        Public Q352_Hardware_ReinforcedMeetingSash As Question
        Public Q354_Hardware_SashLock As Question
        Public Q424_Hardware_HardwareRequired As Question

        ''' <summary>
        ''' Parts group. Its search results question keeps a String answer, and the description
        ''' question does not.
        ''' </summary>
        Public Group21_Parts As QuestionGroup
        Public Q427_Parts_SearchResults As Question
        Public QV427_Parts_SearchResultsAnswer As String
        Public Q428_Parts_Part_PTODesc As Question

        ''' <summary>
        ''' SidelitePanel mirrors DoorPanel below; most questions here have a door counterpart with
        ''' the same name minus "Sidelite". For example, glass family is Q55 and Q66 here and Q56
        ''' and Q123 for the door.
        ''' </summary>
        Public Group23_SidelitePanel As QuestionGroup
        ''' <summary>
        ''' Sidelite manufacturer has no answer field, unlike the style and texture questions that
        ''' follow.
        ''' </summary>
        Public Q24_SidelitePanel_FiberglassSideliteManufacturer As Question
        Public Q33_SidelitePanel_SideliteGlassMoulding As Question
        Public Q38_SidelitePanel_FiberglassSideliteStyle As Question
        Public QV38_SidelitePanel_FiberglassSideliteStyleAnswer As String
        Public Q39_SidelitePanel_FiberglassSideliteTexture As Question
        Public QV39_SidelitePanel_FiberglassSideliteTextureAnswer As String
        ''' <summary>
        ''' SideliteGlassFamily appears as Q55 and Q66; only Q66 holds the answer.
        ''' </summary>
        Public Q55_SidelitePanel_SideliteGlassFamily As Question
        Public Q65_SidelitePanel_SideliteGlassSize As Question
        Public QV65_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q66_SidelitePanel_SideliteGlassFamily As Question
        Public QV66_SidelitePanel_SideliteGlassFamilyAnswer As String
        ''' <summary>
        ''' CustomGlassCutOutLocation appears as Q67 and Q184, answer on Q184. Its door counterpart
        ''' pairs Q181 and Q182.
        ''' </summary>
        Public Q67_SidelitePanel_SideliteCustomGlassCutOutLocation As Question
        ''' <summary>
        ''' Seven glass-name questions follow, one per glass source. Only Q122, Q131 and Q133 keep
        ''' answers, which is not the same set the door panel keeps (Q124, Q126).
        ''' </summary>
        Public Q122_SidelitePanel_SideliteVerreSelectGlassName As Question
        Public QV122_SidelitePanel_SideliteVerreSelectGlassNameAnswer As String
        Public Q131_SidelitePanel_SideliteNovatechGlassName As Question
        Public QV131_SidelitePanel_SideliteNovatechGlassNameAnswer As String
        Public Q132_SidelitePanel_SideliteTrimliteGlassName As Question
        Public Q133_SidelitePanel_SideliteSpecialtyGlassName As Question
        Public QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String
        Public Q134_SidelitePanel_SideliteVitreArtGlassName As Question
        Public Q135_SidelitePanel_SideliteODLGlassName As Question
        Public Q136_SidelitePanel_SideliteFusionGlassName As Question
        ''' <summary>
        ''' Glazing method (Q138, Q141) and glazing type (Q142, Q143) each come as a same-name pair,
        ''' with answers on the second question.
        ''' </summary>
        Public Q138_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public Q141_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public QV141_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Q142_SidelitePanel_SideliteStandardGlazingType As Question
        Public Q143_SidelitePanel_SideliteStandardGlazingType As Question
        Public QV143_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
        Public Q144_SidelitePanel_CustomSideliteGlassDescription As Question
        Public Q148_SidelitePanel_SideliteStandardGlassStrength As Question
        ''' <summary>
        ''' Sidelite custom glass size and height have no FreeNumeric twin, whereas the door's
        ''' custom height has Q300 with a Single value.
        ''' </summary>
        Public Q152_SidelitePanel_SideliteCustomGlassSize As Question
        Public Q153_SidelitePanel_SideliteCustomGlassHeight As Question
        Public Q154_SidelitePanel_SideliteCamingOptions As Question
        Public Q157_SidelitePanel_SideliteEnergeticGlass As Question
        Public Q159_SidelitePanel_SideliteGlassQuantity As Question
        ''' <summary>
        ''' Steel sidelite style keeps an answer, as the door's steel slab style Q160 does.
        ''' </summary>
        Public Q165_SidelitePanel_SteelSideliteStyle As Question
        Public QV165_SidelitePanel_SteelSideliteStyleAnswer As String
        ''' <summary>
        ''' PrestigeMouldingStyle appears as Q167 and Q168, answer on Q168. The installation
        ''' question has none.
        ''' </summary>
        Public Q167_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public Q168_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV168_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String
        Public Q169_SidelitePanel_SidelitePrestigeMouldingInstallation As Question
        ''' <summary>
        ''' SideliteExecutivePanel appears as Q174 and Q177, answer on Q177. The custom executive
        ''' panel question has none.
        ''' </summary>
        Public Q174_SidelitePanel_SideliteExecutivePanel As Question
        Public Q176_SidelitePanel_SideliteDynastieMouldingInstallationOption As Question
        Public Q177_SidelitePanel_SideliteExecutivePanel As Question
        Public QV177_SidelitePanel_SideliteExecutivePanelAnswer As String
        Public Q178_SidelitePanel_SideliteCustomExecutivePanel As Question
        Public Q184_SidelitePanel_SideliteCustomGlassCutOutLocation As Question
        Public QV184_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer As String
        Public Q185_SidelitePanel_SideliteCutOutLocationfromTopedgeofslab As Question
        Public Q188_SidelitePanel_SideliteCustomSlabMadeToOrder As Question
        ''' <summary>
        ''' Second SideliteEnergeticGlass question. Q157 shares its name, but only this one keeps an
        ''' answer.
        ''' </summary>
        Public Q358_SidelitePanel_SideliteEnergeticGlass As Question
        Public QV358_SidelitePanel_SideliteEnergeticGlassAnswer As String
        Public Q415_SidelitePanel_SideliteConstructionSlabInstalled As Question
        Public Q422_SidelitePanel_SideliteSweepIncluded As Question
        ''' <summary>
        ''' Panel-needed and glass moulding questions keep String answers (Q423, Q426); Q33 shares
        ''' the moulding name without one.
        ''' </summary>
        Public Q423_SidelitePanel_SidelitePanelNeeded As Question
        Public QV423_SidelitePanel_SidelitePanelNeededAnswer As String
        Public Q426_SidelitePanel_SideliteGlassMoulding As Question
        Public QV426_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q440_SidelitePanel_SideliteGlassCode As Question

        ''' <summary>
        ''' DoorPanel group, parallel to SidelitePanel, with its own same-name pairs and answer
        ''' fields.
        ''' </summary>
        Public Group25_DoorPanel As QuestionGroup
        Public Q26_DoorPanel_FiberglassSlabManufacturer As Question
        Public Q32_DoorPanel_GlassMoulding As Question
        Public Q36_DoorPanel_FiberglassSlabStyle As Question
        Public QV36_DoorPanel_FiberglassSlabStyleAnswer As String
        Public Q37_DoorPanel_FiberglassSlabTexture As Question
        Public QV37_DoorPanel_FiberglassSlabTextureAnswer As String
        Public Q40_DoorPanel_DecorativeShelf As Question
        ''' <summary>
        ''' EdgeCapand18lockblock appears as Q42 and Q166; only Q166 keeps an answer.
        ''' </summary>
        Public Q42_DoorPanel_EdgeCapand18lockblock As Question
        Public Q56_DoorPanel_DoorGlassFamily As Question
        Public Q57_DoorPanel_GlassSize As Question
        ''' <summary>
        ''' DoorGlassFamily appears as Q56 and Q123; QV123 holds the answer.
        ''' </summary>
        Public Q123_DoorPanel_DoorGlassFamily As Question
        Public QV123_DoorPanel_DoorGlassFamilyAnswer As String
        ''' <summary>
        ''' Seven door glass-name questions follow, one per source. Only Q124 and Q126 keep String
        ''' answers.
        ''' </summary>
        Public Q124_DoorPanel_NovatechGlassName As Question
        Public QV124_DoorPanel_NovatechGlassNameAnswer As String
        Public Q125_DoorPanel_TrimliteGlassName As Question
        Public Q126_DoorPanel_SpecialtyGlassName As Question
        Public QV126_DoorPanel_SpecialtyGlassNameAnswer As String
        Public Q127_DoorPanel_VitreArtGlassName As Question
        Public Q128_DoorPanel_VerreSelectGlassName As Question
        Public Q129_DoorPanel_ODLGlassName As Question
        Public Q130_DoorPanel_FusionGlassName As Question
        ''' <summary>
        ''' StandardGlazingMethod (Q137, Q139) and StandardGlazingType (Q140, Q145) are same-name
        ''' pairs with answers on the later number.
        ''' </summary>
        Public Q137_DoorPanel_StandardGlazingMethod As Question
        Public Q139_DoorPanel_StandardGlazingMethod As Question
        Public QV139_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q140_DoorPanel_StandardGlazingType As Question
        Public Q145_DoorPanel_StandardGlazingType As Question
        Public QV145_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q146_DoorPanel_CustomGlassDescription As Question
        Public Q147_DoorPanel_StandardGlassStrength As Question
        ''' <summary>
        ''' Door glass size appears as Q57 and Q149, answer on Q149. Custom size and height follow
        ''' without answer fields.
        ''' </summary>
        Public Q149_DoorPanel_GlassSize As Question
        Public QV149_DoorPanel_GlassSizeAnswer As String
        Public Q150_DoorPanel_CustomDoorGlassSize As Question
        Public Q151_DoorPanel_CustomDoorGlassHeight As Question
        Public Q155_DoorPanel_CamingOptions As Question
        Public Q156_DoorPanel_EnergeticGlass As Question
        Public Q158_DoorPanel_GlassQuantity As Question
        ''' <summary>
        ''' Steel slab style with a captured answer, mirroring the sidelite's Q165.
        ''' </summary>
        Public Q160_DoorPanel_SteelSlabStyle As Question
        Public QV160_DoorPanel_SteelSlabStyleAnswer As String
        Public Q166_DoorPanel_EdgeCapand18lockblock As Question
        Public QV166_DoorPanel_EdgeCapand18lockblockAnswer As String
        ''' <summary>
        ''' Prestige moulding style is held twice (Q170 and Q171), with the answer on Q171.
        ''' </summary>
        Public Q170_DoorPanel_PrestigeMouldingStyle As Question
        Public Q171_DoorPanel_PrestigeMouldingStyle As Question
        Public QV171_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Q172_DoorPanel_PrestigeMouldingInstallation As Question
        ''' <summary>
        ''' ExecutivePanel appears as Q173 and Q179, with the answer on Q179.
        ''' </summary>
        Public Q173_DoorPanel_ExecutivePanel As Question
        Public Q175_DoorPanel_DynastieMouldingInstallation As Question
        Public Q179_DoorPanel_ExecutivePanel As Question
        Public QV179_DoorPanel_ExecutivePanelAnswer As String
        Public Q180_DoorPanel_CustomExecutivePanel As Question
        ''' <summary>
        ''' CustomGlassCutOutLocation appears as Q181 and Q182, answer on Q182. The offset questions
        ''' from the left and top edges have no answer fields.
        ''' </summary>
        Public Q181_DoorPanel_CustomGlassCutOutLocation As Question
        Public Q182_DoorPanel_CustomGlassCutOutLocation As Question
        Public QV182_DoorPanel_CustomGlassCutOutLocationAnswer As String
        Public Q183_DoorPanel_CutOutLocationfromleftedgeofslab As Question
        Public Q186_DoorPanel_CutOutLocationfromTopedgeofslab As Question
        Public Q187_DoorPanel_CustomSlabMadeToOrder As Question
        Public Q189_DoorPanel_ReinforcementBar As Question
        ''' <summary>
        ''' Door custom glass height as free numeric input, held as a Single that defaults to 0.
        ''' </summary>
        Public Q300_DoorPanel_CustomDoorGlassHeightFreeNumeric As Question
        Public QV300_DoorPanel_CustomDoorGlassHeightFloatValue As Single
        ''' <summary>
        ''' PanelNeeded appears as Q416 and Q421 with the answer on Q421, and GlassMoulding as Q32
        ''' and Q425 with the answer on Q425.
        ''' </summary>
        Public Q414_DoorPanel_ConstructionSlabInstalled As Question
        Public Q416_DoorPanel_PanelNeeded As Question
        Public Q420_DoorPanel_SweepIncluded As Question
        Public Q421_DoorPanel_PanelNeeded As Question
        Public QV421_DoorPanel_PanelNeededAnswer As String
        Public Q425_DoorPanel_GlassMoulding As Question
        Public QV425_DoorPanel_GlassMouldingAnswer As String
        Public Q439_DoorPanel_DoorGlassCode As Question

        ''' <summary>
        ''' ColorFinish is the largest group. Most colour questions are followed somewhere by a
        ''' description question (names ending in MatchDescription or Description) that has no
        ''' answer field, and many colours come as same-name pairs with the answer on the later
        ''' number.
        ''' </summary>
        Public Group161_ColorFinish As QuestionGroup
        ''' <summary>
        ''' Color appears as Q162 and Q164; only Q164 keeps an answer.
        ''' </summary>
        Public Q162_ColorFinish_Color As Question
        Public Q164_ColorFinish_Color As Question
        Public QV164_ColorFinish_ColorAnswer As String
        ''' <summary>
        ''' Staining mode keeps a String answer, and stain colour does not.
        ''' </summary>
        Public Q190_ColorFinish_Stainingmode As Question
        Public QV190_ColorFinish_StainingmodeAnswer As String
        Public Q191_ColorFinish_StainColor As Question
        ''' <summary>
        ''' Exterior and interior paint colours keep answers. The post colour questions here (Q247,
        ''' Q249) have later twins, Q381 and Q383, which keep them instead.
        ''' </summary>
        Public Q246_ColorFinish_ExteriorPaintColor As Question
        Public QV246_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q247_ColorFinish_ExteriorPostColor As Question
        Public Q248_ColorFinish_InteriorPaintColor As Question
        Public QV248_ColorFinish_InteriorPaintColorAnswer As String
        Public Q249_ColorFinish_InteriorPostColor As Question
        Public Q250_ColorFinish_ExteriorGlassMouldingPaintColors As Question
        Public Q251_ColorFinish_BrickmouldPaintColors As Question
        ''' <summary>
        ''' Paint appears as Q252 and Q325, with the answer on Q325.
        ''' </summary>
        Public Q252_ColorFinish_Paint As Question
        Public Q256_ColorFinish_FrameOptionsColor As Question
        Public Q325_ColorFinish_Paint As Question
        Public QV325_ColorFinish_PaintAnswer As String
        Public Q326_ColorFinish_PaintMortiseHandle As Question
        ''' <summary>
        ''' Exterior colour, interior colour and paint colour each keep a String answer. The
        ''' QuestionVisibleAndValueExterior_Color condition pair matches the first by name only.
        ''' </summary>
        Public Q329_ColorFinish_ExteriorColor As Question
        Public QV329_ColorFinish_ExteriorColorAnswer As String
        Public Q330_ColorFinish_InteriorColor As Question
        Public QV330_ColorFinish_InteriorColorAnswer As String
        Public Q331_ColorFinish_PaintColor As Question
        Public QV331_ColorFinish_PaintColorAnswer As String
        Public Q332_ColorFinish_PaintBellevueMobileSashExterior As Question
        Public Q333_ColorFinish_InteriorHandleColor As Question
        Public Q334_ColorFinish_ExteriorPanelsInteriorHandleColor As Question
        Public Q336_ColorFinish_GlazingVinylColor As Question
        Public Q350_ColorFinish_SecurityBarColor As Question
        Public Q365_ColorFinish_ColorMatchDescription As Question
        ''' <summary>
        ''' Exterior kick panel colour (Q366, Q368) and interior kick panel colour (Q370, Q372) are
        ''' same-name pairs with answers on the later numbers. Each has its own description
        ''' question.
        ''' </summary>
        Public Q366_ColorFinish_ExteriorKickPanelColor As Question
        Public Q367_ColorFinish_ExteriorColorMatchDescription As Question
        Public Q368_ColorFinish_ExteriorKickPanelColor As Question
        Public QV368_ColorFinish_ExteriorKickPanelColorAnswer As String
        Public Q369_ColorFinish_ExteriorKickPanelColorMatchDescription As Question
        Public Q370_ColorFinish_InteriorKickPanelColor As Question
        Public Q371_ColorFinish_InteriorColorMatchDescription As Question
        Public Q372_ColorFinish_InteriorKickPanelColor As Question
        Public QV372_ColorFinish_InteriorKickPanelColorAnswer As String
        Public Q373_ColorFinish_InteriorKickPanelColorMatchDescription As Question
        ''' <summary>
        ''' Interior and exterior frame paint colours keep answers. The exterior one is followed by
        ''' a stopper colour pair (Q377, Q380, answer on Q380) and two description questions.
        ''' </summary>
        Public Q374_ColorFinish_InteriorFramePaintColors As Question
        Public QV374_ColorFinish_InteriorFramePaintColorsAnswer As String
        Public Q375_ColorFinish_InteriorFrameColorMatchDescription As Question
        Public Q376_ColorFinish_ExteriorFramePaintColors As Question
        Public QV376_ColorFinish_ExteriorFramePaintColorsAnswer As String
        Public Q377_ColorFinish_ExteriorFrameStopperColor As Question
        Public Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription As Question
        Public Q379_ColorFinish_ExteriorFrameColorMatchDescription As Question
        Public Q380_ColorFinish_ExteriorFrameStopperColor As Question
        Public QV380_ColorFinish_ExteriorFrameStopperColorAnswer As String
        ''' <summary>
        ''' Second instances of the post colour questions, which hold the answers the earlier Q247
        ''' and Q249 do not.
        ''' </summary>
        Public Q381_ColorFinish_ExteriorPostColor As Question
        Public QV381_ColorFinish_ExteriorPostColorAnswer As String
        Public Q382_ColorFinish_ExteriorPostColorMatchDescription As Question
        Public Q383_ColorFinish_InteriorPostColor As Question
        Public QV383_ColorFinish_InteriorPostColorAnswer As String
        Public Q384_ColorFinish_InteriorPostColorMatchDescription As Question
        ''' <summary>
        ''' Exterior slab standard colour appears as Q386 and Q387, answer on Q387. The interior
        ''' slab colour is a single question with its own answer.
        ''' </summary>
        Public Q386_ColorFinish_ExteriorSlabStandardColor As Question
        Public Q387_ColorFinish_ExteriorSlabStandardColor As Question
        Public QV387_ColorFinish_ExteriorSlabStandardColorAnswer As String
        Public Q388_ColorFinish_ExteriorSlabColorMatchDescription As Question
        Public Q389_ColorFinish_InteriorSlabColor As Question
        Public QV389_ColorFinish_InteriorSlabColorAnswer As String
        Public Q390_ColorFinish_InteriorSlabColorMatchDescription As Question
        ''' <summary>
        ''' Interior glass moulding paint colours has no earlier twin. Its exterior counterpart Q393
        ''' repeats Q250.
        ''' </summary>
        Public Q391_ColorFinish_InteriorGlassMouldingPaintColors As Question
        Public QV391_ColorFinish_InteriorGlassMouldingPaintColorsAnswer As String
        Public Q392_ColorFinish_InteriorGlassMouldingColorMatchDescription As Question
        Public Q393_ColorFinish_ExteriorGlassMouldingPaintColors As Question
        Public QV393_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer As String
        Public Q394_ColorFinish_ExteriorGlassMouldingColorMatchDescription As Question
        ''' <summary>
        ''' Screen colour here (Q395, Q398, answer on Q398) is separate from the Screen group's
        ''' slider screen colour question Q307.
        ''' </summary>
        Public Q395_ColorFinish_ScreenColor As Question
        ''' <summary>
        ''' Brickmould paint colours repeat Q251 from earlier in this group; this later question
        ''' keeps the answer.
        ''' </summary>
        Public Q396_ColorFinish_BrickmouldPaintColors As Question
        Public QV396_ColorFinish_BrickmouldPaintColorsAnswer As String
        Public Q397_ColorFinish_BrickmouldColorDescription As Question
        Public Q398_ColorFinish_ScreenColor As Question
        Public QV398_ColorFinish_ScreenColorAnswer As String
        Public Q399_ColorFinish_ScreenColorDescription As Question
        ''' <summary>
        ''' Stain appears as Q400 and Q402, answer on Q402. Kit quantity and the factory, interior
        ''' and exterior stain colours have no answer fields.
        ''' </summary>
        Public Q400_ColorFinish_Stain As Question
        Public Q401_ColorFinish_StainingKitQuantity As Question
        Public Q402_ColorFinish_Stain As Question
        Public QV402_ColorFinish_StainAnswer As String
        Public Q403_ColorFinish_FactoryStainColor As Question
        Public Q404_ColorFinish_InteriorStainColor As Question
        Public Q405_ColorFinish_ExteriorStainColor As Question
        ''' <summary>
        ''' Four painting questions interleave by number: exterior slab (Q406, Q408), exterior
        ''' moulding (Q407, Q412), interior slab (Q409, Q411) and interior moulding (Q410, Q413). In
        ''' each case the later number holds the answer.
        ''' </summary>
        Public Q406_ColorFinish_ExteriorFiberglassSlabPainting As Question
        Public Q407_ColorFinish_ExteriorGlassMouldingPainting As Question
        Public Q408_ColorFinish_ExteriorFiberglassSlabPainting As Question
        Public QV408_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String
        Public Q409_ColorFinish_InteriorFiberglassSlabPainting As Question
        Public Q410_ColorFinish_InteriorGlassMouldingPainting As Question
        Public Q411_ColorFinish_InteriorFiberglassSlabPainting As Question
        Public QV411_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String
        Public Q412_ColorFinish_ExteriorGlassMouldingPainting As Question
        Public QV412_ColorFinish_ExteriorGlassMouldingPaintingAnswer As String
        Public Q413_ColorFinish_InteriorGlassMouldingPainting As Question
        Public QV413_ColorFinish_InteriorGlassMouldingPaintingAnswer As String

        ''' <summary>
        ''' Screen group. Option, vintage and configuration each come as a same-name pair with the
        ''' answer on the later number (Q304, Q295, Q308).
        ''' </summary>
        Public Group244_Screen As QuestionGroup
        Public Q245_Screen_ScreenOption As Question
        Public Q260_Screen_ScreenShippedSeparately As Question
        Public Q262_Screen_ScreenHandleRequired As Question
        Public Q263_Screen_ScreenHandleHeight As Question
        Public Q294_Screen_DMAScreenVintage As Question
        Public Q295_Screen_DMAScreenVintage As Question
        Public QV295_Screen_DMAScreenVintageAnswer As String
        ''' <summary>
        ''' Installation, side, colour, handle model, mesh and mullion questions keep no answers.
        ''' </summary>
        Public Q303_Screen_ScreenInstallation As Question
        Public Q304_Screen_ScreenOption As Question
        Public QV304_Screen_ScreenOptionAnswer As String
        Public Q305_Screen_ScreenSide As Question
        Public Q306_Screen_LumaScreenConfiguration As Question
        Public Q307_Screen_SliderScreenColor As Question
        Public Q308_Screen_LumaScreenConfiguration As Question
        Public QV308_Screen_LumaScreenConfigurationAnswer As String
        Public Q309_Screen_ScreenHandleModel As Question
        Public Q310_Screen_ScreenMesh As Question
        Public Q311_Screen_ScreenCenterMullion As Question
        ''' <summary>
        ''' Panel setup questions for screens, with no answer fields.
        ''' </summary>
        Public Q353_Screen_LumaPanelSetup As Question
        Public Q357_Screen_2Plus2PanelSetup As Question

        ''' <summary>
        ''' Garden group, with a single question whose model answer is kept as text.
        ''' </summary>
        Public Group257_Garden As QuestionGroup
        Public Q258_Garden_DoorModel As Question
        Public QV258_Garden_DoorModelAnswer As String

        ''' <summary>
        ''' Ten questions: five panel positions (left, right, center, center-left, center-right),
        ''' each with an exterior row and an interior row. None keeps an answer field.
        ''' </summary>
        Public Group266_RequiredPanels As QuestionGroup
        Public Q267_RequiredPanels_LeftPanelExteriorRow As Question
        Public Q268_RequiredPanels_RightPanelExteriorRow As Question
        Public Q269_RequiredPanels_CenterPanelExteriorRow As Question
        Public Q270_RequiredPanels_CenterLeftPanelExteriorRow As Question
        Public Q271_RequiredPanels_CenterRightPanelExteriorRow As Question
        Public Q272_RequiredPanels_LeftPanelInteriorRow As Question
        Public Q273_RequiredPanels_RightPanelInteriorRow As Question
        Public Q274_RequiredPanels_CenterPanelInteriorRow As Question
        Public Q275_RequiredPanels_CenterLeftPanelInteriorRow As Question
        Public Q276_RequiredPanels_CenterRightPanelInteriorRow As Question

        ''' <summary>
        ''' BaseColor group: base colour (Q319, Q340), exterior aluminum base colour (Q322, Q327)
        ''' and interior aluminum base colour (Q323, Q335). Each is a same-name pair with the answer
        ''' on the later number.
        ''' </summary>
        Public Group318_BaseColor As QuestionGroup
        Public Q319_BaseColor_BaseColor As Question
        Public Q322_BaseColor_ExteriorAluminumBaseColor As Question
        Public Q323_BaseColor_InteriorAluminumBaseColor As Question
        Public Q327_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV327_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q335_BaseColor_InteriorAluminumBaseColor As Question
        Public QV335_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Q340_BaseColor_BaseColor As Question
        Public QV340_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Client data questions keep no answer fields. They are separate from the IsClientID and
        ''' IsClientGroup condition pairs and linked to them by name only.
        ''' </summary>
        Public Group435_ClientData As QuestionGroup
        Public Q436_ClientData_ClientGroup As Question
        Public Q437_ClientData_ClientID As Question
        Public Q438_ClientData_ClientLastUpdate As Question
        Public Q441_ClientData_ClientTransportBucket As Question
        Public Q442_ClientData_ClientShipRegion As Question

        ''' <summary>
        ''' Quality control group with one question and no answer field.
        ''' </summary>
        Public Group443_QualityControlOptions As QuestionGroup
        Public Q445_QualityControlOptions_CaulkMouldings As Question

        ''' <summary>
        ''' Discounting holds seven same-name question pairs (Booking, Flyer, LowE, Other, Projects,
        ''' PromotionalDiscount, Showroom) and five single questions. Unlike the other groups, no
        ''' question here has a QV answer field.
        ''' </summary>
        Public Group447_Discounting As QuestionGroup
        Public Q448_Discounting_Booking As Question
        Public Q449_Discounting_Booking As Question
        Public Q450_Discounting_Flyer As Question
        Public Q451_Discounting_Flyer As Question
        Public Q452_Discounting_LowE As Question
        Public Q453_Discounting_LowE As Question
        Public Q454_Discounting_Other As Question
        Public Q455_Discounting_Other As Question
        Public Q456_Discounting_OtherdiscountName As Question
        Public Q457_Discounting_Projects As Question
        Public Q458_Discounting_Projects As Question
        Public Q459_Discounting_PromotionalDiscount As Question
        Public Q460_Discounting_PromotionalDiscount As Question
        Public Q461_Discounting_Showroom As Question
        Public Q462_Discounting_Showroom As Question
        Public Q463_Discounting_VolumeRebate As Question
        Public Q464_Discounting_RonaAdditionalDiscount As Question
        Public Q465_Discounting_PickupDiscount As Question
        Public Q466_Discounting_Generaldiscount As Question

        ''' <summary>
        ''' Costing questions for additional labour, paint, parts and service values. Each is a
        ''' Question with no Single or String companion.
        ''' </summary>
        Public Group467_BOMCosting As QuestionGroup
        Public Q468_BOMCosting_BOMAdditionalLabourValue As Question
        Public Q469_BOMCosting_BOMAdditionalPaintValue As Question
        Public Q470_BOMCosting_BOMAdditionalPartsValue As Question
        Public Q471_BOMCosting_BOMAdditionalServiceValue As Question

        ''' <summary>
        ''' Each Dimension is followed by a DV companion. Dimensions named Free pair with a Single
        ''' value, and the listed ones, D44 and D46, pair with a String answer.
        ''' </summary>
        Public D16_FrameHeightFree As Dimension
        Public DV16_FrameHeightValue As Single

        ''' <summary>
        ''' Call width is held two ways, as free numeric D43 and as listed D44. Both companions
        ''' exist together, and nothing here keeps them consistent.
        ''' </summary>
        Public D43_CallWidthFree As Dimension
        Public DV43_CallWidthValue As Single

        Public D44_CallWidth As Dimension
        Public DV44_CallWidthAnswer As String

        ''' <summary>
        ''' Call height follows the same two-way layout as call width: D45 is free numeric and D46
        ''' is listed.
        ''' </summary>
        Public D45_CallHeightFree As Dimension
        Public DV45_CallHeightValue As Single

        Public D46_CallHeight As Dimension
        Public DV46_CallHeightAnswer As String

        ''' <summary>
        ''' Sidelite call width has only a free numeric form, with no listed twin.
        ''' </summary>
        Public D48_SideliteCallWidthFree As Dimension
        Public DV48_SideliteCallWidthValue As Single

        ''' <summary>
        ''' Panel height and width are free numeric only, with Single values that default to 0.
        ''' </summary>
        Public D62_PanelHeightFree As Dimension
        Public DV62_PanelHeightValue As Single

        Public D63_PanelWidthFree As Dimension
        Public DV63_PanelWidthValue As Single

        ''' <summary>
        ''' Frame width is free numeric. Its height counterpart is D16 at the top of the dimension
        ''' list, far from it in numbering.
        ''' </summary>
        Public D95_FrameWidthFree As Dimension
        Public DV95_FrameWidthValue As Single

    End Class


End Class
