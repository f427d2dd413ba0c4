' Caches data from a window object into fields of the nested window-info class. The cached data is
' scalar product attributes, references to every question in the "Unit Type" group, and the
' current answers of a subset of those questions. InitOtherFields copies the window's series,
' shape, product type, base product type and configuration, plus text forms of some of them.
' InitQuestions1 first looks each question up in the window's own group, then asks the parent
' window for any question still missing, and only then reads answers. That way a question found
' only through the parent still has its answer captured. Both methods do nothing unless oWindow is
' already set.
#Region "Imports statements"

Imports System
Imports System.Collections.Generic

#End Region

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering
	
	Partial Private Class WindowInfo_WNF
		
		' Window object
		
		'  Other fields
		
		' Group variables
		
		' Question variables 
		
		'This procedure initializes some important fields from the window object
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			' Without a window the method returns early and every field keeps whatever value it
			' held before; nothing is cleared or defaulted here.
			If oWindow Is Nothing Then Exit Sub
			
			' Values are copied once per call, so a later change on the window is not seen in
			' these fields until this method runs again.
			iSeriesID = oWindow.SeriesID
			iShape = oWindow.Shape
			iPType = oWindow.ProductType
			iBasePType = oWindow.BaseProductType
			iPConf = oWindow.ProductConfiguration
			
			' The string fields come from the same properties as iPType and iBasePType, so the
			' numeric and text forms agree as of this call.
			sPType = oWindow.ProductType.ToString
			sBasePType = oWindow.BaseProductType.ToString
			' The series is kept both as an ID (iSeriesID) and as a name, taken from two separate
			' window properties.
			sSeries = oWindow.SeriesName
			
		End Sub
		
		'This procedure is used to initialize all group and question variables for all questions
		'present in the Group "Unit Type"
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions1()
			' This guard is needed before the parent fallback as well, since that step reads
			' oWindow.ParentWindow and would fail on a Nothing window.
			If oWindow Is Nothing Then
				Exit Sub
			End If
			
			' The group is found by its display name; the check below guards the case where this
			' lookup yields Nothing, and in that case the whole local pass is skipped.
			Group1_UnitType = oWindow.QuestionGroups("Unit Type")
			If Not Group1_UnitType Is Nothing Then
				
				' Every lookup key is an exact question name, and the same text is repeated in the
				' parent fallback below, so a renamed question must be changed in both places.
				Q2_UnitType_Liquidation = Group1_UnitType.Questions("Liquidation")
				
				' The key contains two spaces before the parenthesis; the fallback call uses the
				' identical text, and both must keep matching the question's real name.
				Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions("Show Additional Options  (Internal Only)")
				
				Q4_UnitType_QCByManager = Group1_UnitType.Questions("QC By Manager")
				
				' This question has the same name as its group; the group name is the FindQuestion
				' group argument and this name is its question argument.
				Q5_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
				
				Q6_UnitType_SchedulingPriority = Group1_UnitType.Questions("Scheduling Priority")
				
				Q7_UnitType_RepairReship = Group1_UnitType.Questions("Repair Reship")
				
				Q8_UnitType_TemplateRequired = Group1_UnitType.Questions("Template Required")
				
				Q9_UnitType_DrawingSuppliedbyCustomer = Group1_UnitType.Questions("Drawing Supplied by Customer")
				
				Q10_UnitType_CommodityDoor = Group1_UnitType.Questions("Commodity Door")
				
				Q11_UnitType_ShipEarly = Group1_UnitType.Questions("Ship Early")
				
				' Unlike most keys this one has no space between words; it must match the stored
				' question name as written.
				Q12_UnitType_UnitTag = Group1_UnitType.Questions("UnitTag")
				
				' Q15 and Q22 are both looked up with the same "Slab Material" key. Only Q22 has
				' its answer read at the end of this method.
				Q15_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
				
				Q22_UnitType_SlabMaterial = Group1_UnitType.Questions("Slab Material")
				
				Q28_UnitType_MastergrainFrame = Group1_UnitType.Questions("Mastergrain Frame")
				
				Q29_UnitType_FiberglassDoorManufacturer = Group1_UnitType.Questions("Fiberglass Door Manufacturer")
				
				Q30_UnitType_FiberglassDoorTexture = Group1_UnitType.Questions("Fiberglass Door Texture")
				
				' Q34 and Q35 share one key, as do Q49/Q53, Q50/Q52, Q28/Q69 and Q259/Q302; in
				' each pair only the later field gets an answer variable.
				Q34_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
				
				Q35_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
				
				Q47_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
				
				Q49_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
				
				Q50_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
				
				Q51_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
				
				Q52_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
				
				Q53_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
				
				Q54_UnitType_FireRatedDoor = Group1_UnitType.Questions("Fire Rated Door")
				
				' Keys may contain parentheses and spaces, so they are matched as literal text.
				Q64_UnitType_HeightofMullPostFloortoCenterofMullPost = Group1_UnitType.Questions("Height of Mull Post (Floor to Center of Mull Post)")
				
				Q69_UnitType_MastergrainFrame = Group1_UnitType.Questions("Mastergrain Frame")
				
				Q72_UnitType_TopliteInstallation = Group1_UnitType.Questions("Toplite Installation")
				
				Q101_UnitType_AssembledSidelite = Group1_UnitType.Questions("Assembled Sidelite")
				
				Q103_UnitType_AluminiumPostShape = Group1_UnitType.Questions("Aluminium Post Shape")
				
				Q104_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
				
				Q254_UnitType_ShippingMethod = Group1_UnitType.Questions("Shipping Method")
				
				Q259_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
				
				Q261_UnitType_DisableInventoryMode = Group1_UnitType.Questions("Disable Inventory Mode")
				
				Q264_UnitType_SliderPanelSets = Group1_UnitType.Questions("Slider Panel Sets")
				
				Q278_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
				
				Q302_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
				
				Q339_UnitType_PriceListOverride = Group1_UnitType.Questions("Price List Override")
				
				Q355_UnitType_InternalProductSKU = Group1_UnitType.Questions("Internal Product SKU")
				
				Q356_UnitType_GroupUPC = Group1_UnitType.Questions("Group UPC")
				
				Q432_UnitType_ProductionLeadTime = Group1_UnitType.Questions("Production Lead Time")
				
				Q433_UnitType_LeadTimeCodes = Group1_UnitType.Questions("Lead Time Codes")
				
				Q434_UnitType_ClientPricebookSetting = Group1_UnitType.Questions("Client Pricebook Setting")
				
				Q444_UnitType_DemoDoor = Group1_UnitType.Questions("Demo Door")
				
				' After this last assignment the local pass is done; any field the group lookup
				' left Nothing is handled by the parent pass that follows.
				Q446_UnitType_DoorForProject = Group1_UnitType.Questions("Door For Project")
				
			End If
			
			' The fallback runs only for a window with a parent. Each field is filled only while
			' it is still Nothing, so a question found in the window's own group always wins over
			' the parent's.
			If Not oWindow.ParentWindow Is Nothing Then
				
				' QG is passed to every FindQuestion call but is not read again in this method;
				' only the question fields matter here.
				Dim QG As QuestionGroup = Nothing
				
				' Each check stands alone, so a question missing locally can still be filled from
				' the parent even when its neighbours were found locally.
				If Q2_UnitType_Liquidation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Liquidation", QG, Q2_UnitType_Liquidation)
				End If
				
				If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", QG, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
				End If
				
				If Q4_UnitType_QCByManager Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "QC By Manager", QG, Q4_UnitType_QCByManager)
				End If
				
				If Q5_UnitType_UnitType Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG, Q5_UnitType_UnitType)
				End If
				
				If Q6_UnitType_SchedulingPriority Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Scheduling Priority", QG, Q6_UnitType_SchedulingPriority)
				End If
				
				If Q7_UnitType_RepairReship Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Repair Reship", QG, Q7_UnitType_RepairReship)
				End If
				
				If Q8_UnitType_TemplateRequired Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", QG, Q8_UnitType_TemplateRequired)
				End If
				
				If Q9_UnitType_DrawingSuppliedbyCustomer Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Drawing Supplied by Customer", QG, Q9_UnitType_DrawingSuppliedbyCustomer)
				End If
				
				If Q10_UnitType_CommodityDoor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", QG, Q10_UnitType_CommodityDoor)
				End If
				
				If Q11_UnitType_ShipEarly Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Ship Early", QG, Q11_UnitType_ShipEarly)
				End If
				
				If Q12_UnitType_UnitTag Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "UnitTag", QG, Q12_UnitType_UnitTag)
				End If
				
				If Q15_UnitType_SlabMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", QG, Q15_UnitType_SlabMaterial)
				End If
				
				' This uses the same name as the Q15 lookup above, so both fields are resolved by
				' one identical search when the local group lacked them.
				If Q22_UnitType_SlabMaterial Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", QG, Q22_UnitType_SlabMaterial)
				End If
				
				If Q28_UnitType_MastergrainFrame Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", QG, Q28_UnitType_MastergrainFrame)
				End If
				
				If Q29_UnitType_FiberglassDoorManufacturer Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", QG, Q29_UnitType_FiberglassDoorManufacturer)
				End If
				
				If Q30_UnitType_FiberglassDoorTexture Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", QG, Q30_UnitType_FiberglassDoorTexture)
				End If
				
				If Q34_UnitType_DirectSetSideliteOptions Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", QG, Q34_UnitType_DirectSetSideliteOptions)
				End If
				
				If Q35_UnitType_DirectSetSideliteOptions Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", QG, Q35_UnitType_DirectSetSideliteOptions)
				End If
				
				If Q47_UnitType_MullingConstructionMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", QG, Q47_UnitType_MullingConstructionMethod)
				End If
				
				If Q49_UnitType_OperationVenting Is Nothing Then
					' This and the Q53 lookup below use the same "Operation / Venting" name, with
					' spaces around the slash.
					oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", QG, Q49_UnitType_OperationVenting)
				End If
				
				If Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", QG, Q50_UnitType_ConfigurationOperationVenting)
				End If
				
				If Q51_UnitType_SwingOrientation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", QG, Q51_UnitType_SwingOrientation)
				End If
				
				If Q52_UnitType_ConfigurationOperationVenting Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", QG, Q52_UnitType_ConfigurationOperationVenting)
				End If
				
				If Q53_UnitType_OperationVenting Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", QG, Q53_UnitType_OperationVenting)
				End If
				
				If Q54_UnitType_FireRatedDoor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Fire Rated Door", QG, Q54_UnitType_FireRatedDoor)
				End If
				
				If Q64_UnitType_HeightofMullPostFloortoCenterofMullPost Is Nothing Then
					' The fallback key must stay identical to the one used in the local pass,
					' including the parentheses.
					oWindow.ParentWindow.FindQuestion("Unit Type", "Height of Mull Post (Floor to Center of Mull Post)", QG, Q64_UnitType_HeightofMullPostFloortoCenterofMullPost)
				End If
				
				If Q69_UnitType_MastergrainFrame Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", QG, Q69_UnitType_MastergrainFrame)
				End If
				
				If Q72_UnitType_TopliteInstallation Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Toplite Installation", QG, Q72_UnitType_TopliteInstallation)
				End If
				
				If Q101_UnitType_AssembledSidelite Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Assembled Sidelite", QG, Q101_UnitType_AssembledSidelite)
				End If
				
				If Q103_UnitType_AluminiumPostShape Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Aluminium Post Shape", QG, Q103_UnitType_AluminiumPostShape)
				End If
				
				If Q104_UnitType_ProductBranding Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", QG, Q104_UnitType_ProductBranding)
				End If
				
				If Q254_UnitType_ShippingMethod Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Shipping Method", QG, Q254_UnitType_ShippingMethod)
				End If
				
				If Q259_UnitType_Assembly Is Nothing Then
					' Q259 and Q302 both search for "Assembly"; only Q302's answer is read below.
					oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", QG, Q259_UnitType_Assembly)
				End If
				
				If Q261_UnitType_DisableInventoryMode Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Disable Inventory Mode", QG, Q261_UnitType_DisableInventoryMode)
				End If
				
				If Q264_UnitType_SliderPanelSets Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", QG, Q264_UnitType_SliderPanelSets)
				End If
				
				If Q278_UnitType_OperatingPanelExteriorView Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", QG, Q278_UnitType_OperatingPanelExteriorView)
				End If
				
				If Q302_UnitType_Assembly Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", QG, Q302_UnitType_Assembly)
				End If
				
				If Q339_UnitType_PriceListOverride Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Price List Override", QG, Q339_UnitType_PriceListOverride)
				End If
				
				If Q355_UnitType_InternalProductSKU Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Internal Product SKU", QG, Q355_UnitType_InternalProductSKU)
				End If
				
				If Q356_UnitType_GroupUPC Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Group UPC", QG, Q356_UnitType_GroupUPC)
				End If
				
				If Q432_UnitType_ProductionLeadTime Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Production Lead Time", QG, Q432_UnitType_ProductionLeadTime)
				End If
				
				If Q433_UnitType_LeadTimeCodes Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Lead Time Codes", QG, Q433_UnitType_LeadTimeCodes)
				End If
				
				If Q434_UnitType_ClientPricebookSetting Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Client Pricebook Setting", QG, Q434_UnitType_ClientPricebookSetting)
				End If
				
				If Q444_UnitType_DemoDoor Is Nothing Then
					oWindow.ParentWindow.FindQuestion("Unit Type", "Demo Door", QG, Q444_UnitType_DemoDoor)
				End If
				
				If Q446_UnitType_DoorForProject Is Nothing Then
					' This is the last fallback lookup; after it any field still Nothing means
					' neither the window nor its parent supplied the question.
					oWindow.ParentWindow.FindQuestion("Unit Type", "Door For Project", QG, Q446_UnitType_DoorForProject)
				End If
				
			End If
			
			' Initialize Answers
			If Not Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
				' Answers are read only after both lookup passes, so parent-supplied questions are
				' included. Each QV field takes the answer's backend name. When its question is
				' Nothing the QV field is left as it was.
				QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
			End If
			
			If Not Q5_UnitType_UnitType Is Nothing Then
				' A question found in neither place leaves its QV field as it was before the call.
				QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
			End If
			
			If Not Q10_UnitType_CommodityDoor Is Nothing Then
				' 18 of the 45 question fields get an answer variable here; the rest are only
				' stored as references.
				QV10_UnitType_CommodityDoorAnswer = Q10_UnitType_CommodityDoor.CurrentAnswerBackendName
			End If
			
			If Not Q22_UnitType_SlabMaterial Is Nothing Then
				' The Slab Material answer is taken from Q22, not Q15, although both fields are
				' looked up by the same name.
				QV22_UnitType_SlabMaterialAnswer = Q22_UnitType_SlabMaterial.CurrentAnswerBackendName
			End If
			
			If Not Q29_UnitType_FiberglassDoorManufacturer Is Nothing Then
				QV29_UnitType_FiberglassDoorManufacturerAnswer = Q29_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
			End If
			
			If Not Q30_UnitType_FiberglassDoorTexture Is Nothing Then
				QV30_UnitType_FiberglassDoorTextureAnswer = Q30_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
			End If
			
			If Not Q35_UnitType_DirectSetSideliteOptions Is Nothing Then
				' Of the two Direct Set Sidelite Options fields, only Q35 is read for its answer.
				QV35_UnitType_DirectSetSideliteOptionsAnswer = Q35_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
			End If
			
			If Not Q47_UnitType_MullingConstructionMethod Is Nothing Then
				QV47_UnitType_MullingConstructionMethodAnswer = Q47_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
			End If
			
			If Not Q51_UnitType_SwingOrientation Is Nothing Then
				QV51_UnitType_SwingOrientationAnswer = Q51_UnitType_SwingOrientation.CurrentAnswerBackendName
			End If
			
			If Not Q52_UnitType_ConfigurationOperationVenting Is Nothing Then
				' Q52, not Q50, supplies the Configuration Operation / Venting answer.
				QV52_UnitType_ConfigurationOperationVentingAnswer = Q52_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
			End If
			
			If Not Q53_UnitType_OperationVenting Is Nothing Then
				' Q53, not Q49, supplies the Operation / Venting answer.
				QV53_UnitType_OperationVentingAnswer = Q53_UnitType_OperationVenting.CurrentAnswerBackendName
			End If
			
			If Not Q54_UnitType_FireRatedDoor Is Nothing Then
				QV54_UnitType_FireRatedDoorAnswer = Q54_UnitType_FireRatedDoor.CurrentAnswerBackendName
			End If
			
			If Not Q69_UnitType_MastergrainFrame Is Nothing Then
				' Q69, not Q28, supplies the Mastergrain Frame answer.
				QV69_UnitType_MastergrainFrameAnswer = Q69_UnitType_MastergrainFrame.CurrentAnswerBackendName
			End If
			
			If Not Q104_UnitType_ProductBranding Is Nothing Then
				QV104_UnitType_ProductBrandingAnswer = Q104_UnitType_ProductBranding.CurrentAnswerBackendName
			End If
			
			If Not Q264_UnitType_SliderPanelSets Is Nothing Then
				QV264_UnitType_SliderPanelSetsAnswer = Q264_UnitType_SliderPanelSets.CurrentAnswerBackendName
			End If
			
			If Not Q278_UnitType_OperatingPanelExteriorView Is Nothing Then
				QV278_UnitType_OperatingPanelExteriorViewAnswer = Q278_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
			End If
			
			If Not Q302_UnitType_Assembly Is Nothing Then
				' Of the two Assembly fields, only Q302 is read for its answer.
				QV302_UnitType_AssemblyAnswer = Q302_UnitType_Assembly.CurrentAnswerBackendName
			End If
			
			If Not Q339_UnitType_PriceListOverride Is Nothing Then
				' Last answer read; the method ends with no result, and its effect is only the
				' fields set above.
				QV339_UnitType_PriceListOverrideAnswer = Q339_UnitType_PriceListOverride.CurrentAnswerBackendName
			End If
			
		End Sub
		
	End Class
	
End Class
