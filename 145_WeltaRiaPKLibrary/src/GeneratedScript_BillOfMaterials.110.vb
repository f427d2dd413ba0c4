' Each function here decides whether one part stays in an assembly's bill of materials for a given
' window. It returns True to keep the part and False to exclude it. Each function wraps the source
' window in its own WindowInfo type. It then tests answer strings, numeric values, the assembly
' ID, ShortDescriptionIDList or a lazily evaluated custom condition. Each rule that fires records
' its rule number through AddHistoryLogEntryFilterRule. The rules run in order and overwrite
' returnValue, so a later inclusion rule can undo an earlier exclusion.
Option Strict Off
Option Explicit On
Imports ZALDETIA.DataLayer
Imports WeltaRia.Interface.Catalog
Imports WeltaRia.Interface.CustomValidation
Imports WeltaRia.Interface.DataObject
Imports WeltaRia.Interface.Window
Imports WeltaRia.Library
Imports WeltaRia.Library.Data_Access_Layer
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "BomWindowRules_Filter_Pt110"
    ''' <summary>
    ''' Two independent exclusion rules run here, and both can log. The first excludes on a "no
    ''' screen" style answer. The second excludes when custom condition ICAP546 is False. For
    ''' example, with the answer "None" and ICAP546 True, only rule 49960 logs and the function
    ''' still returns False, because nothing sets returnValue back to True.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case192(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		'rule 1 if compare text
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE192(windowToBind)
		' These three comparisons form an OR chain: each later test runs only when the earlier
		' ones failed. The result is True when the answer equals any of "No Screen", "None" or
		' "Unanswered" exactly.
		result = windowInfo.QV2_Screen_ScreenOptionAnswer = "No Screen"
		If Not result Then
			result = windowInfo.QV2_Screen_ScreenOptionAnswer = "None"
		End If
		If Not result Then
			result = windowInfo.QV2_Screen_ScreenOptionAnswer = "Unanswered"
		End If
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(49960, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		' CustomCondition is called only while the CFNotSet flag is still set. Clearing the flag
		' afterwards makes later reads on this wrapper reuse the stored CF_ICAP546 value.
		If windowInfo.CFNotSet_ICAP546 Then
			windowInfo.CF_ICAP546 = CustomCondition("ICAP546", New CustomWindowBOMExclusionConditionParam(SourceWindow))
			windowInfo.CFNotSet_ICAP546 = False
		End If
		' The exclusion fires when the condition is False. A True condition leaves returnValue as
		' the first rule left it.
		result = Not windowInfo.CF_ICAP546
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(51639, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	''' <summary>
	''' This uses the same screen-answer test as Case192 with its own rule number, 49948, and has no
	''' custom-condition rule.
	''' </summary>
	Private Function CSAssemblyPartFiltering_Case193(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		'rule 1 if compare text
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE193(windowToBind)
		result = windowInfo.QV2_Screen_ScreenOptionAnswer = "No Screen"
		If Not result Then
			result = windowInfo.QV2_Screen_ScreenOptionAnswer = "None"
		End If
		If Not result Then
			result = windowInfo.QV2_Screen_ScreenOptionAnswer = "Unanswered"
		End If
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(49948, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case194(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		'rule 1 if compare text
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE194(windowToBind)
		' The part is excluded unless the trim answer is exactly "3 sides" or "4 Sides", with the
		' capitalisation as written. For example, "4 Sides" makes the second test False, so the
		' part is kept. An unanswered or empty value is excluded.
		result = Not (windowInfo.QV2_Frame_InteriorPVCJTrim34Answer = "3 sides")
		result = result AndAlso windowInfo.QV2_Frame_InteriorPVCJTrim34Answer <> "4 Sides"
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(50711, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case143(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		'rule 1 if compare text
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE143(windowToBind)
		' The doubled quote is VB's escape for a literal inch mark, so the compared text ends in 1
		' 1/4". Any of the three listed answers excludes the part under rule 50698.
		result = windowInfo.QV2_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, Ext Sill 1 1/4"""
		If Not result Then
			result = windowInfo.QV2_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4"""
		End If
		If Not result Then
			result = windowInfo.QV2_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only"
		End If
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(50698, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case150(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		'rule 1 if compare text
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE150(windowToBind)
		' This is a whitelist. The part survives only when the sidelite answer is one of the five
		' listed values. Anything else, including an empty answer, triggers rule 53753.
		result = Not (windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite")
		result = result AndAlso windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "3/4 Lite"
		result = result AndAlso windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "53"
		result = result AndAlso windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "64"
		result = result AndAlso windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "Other"
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(53753, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case155(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE155(windowToBind)
		' Three alternative exclusion branches follow, and each is evaluated only if the earlier
		' ones came out False. Branch one applies when ShortDescriptionIDList holds neither 22 nor
		' 21 and the door glass family is outside its list. Branch two applies when ID 21 is
		' present and the sidelite glass family is outside its list. Branch three applies when ID
		' 22 is present and the door glass family is outside its list. ShortDescriptionIDList is
		' class state, not a parameter.
		result = Not ShortDescriptionIDList.Contains(22)
		' The AndAlso chain short-circuits: if ID 21 is present, the door-glass comparisons are
		' skipped and result stays False, which hands control to the sidelite branch.
		result = result AndAlso Not ShortDescriptionIDList.Contains(21) AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Trimlite Complete Line Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Vitre-Art Quick Ship Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Specialty Quick Ship Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Novatech Complete Line Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Verre Quick Ship Select"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Novatech Quick Ship Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Vitre-Art Complete Line Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Verre Complete Line Select"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Specialty Complete Line Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "ODL Complete Line Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Trimlite Quick Ship Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Fusion Complete Line Glass"
		result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Vitre-Art Quick Ship Glass"
		If Not result Then
			' For example, if the list contains 21 and the sidelite answer is "ODL Complete Line
			' Glass", this branch gives False. The next branch then needs ID 22; without it,
			' result stays False and the part is kept.
			result = ShortDescriptionIDList.Contains(21) AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Vitre-Art Complete Line Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Vitre-Art Quick Ship Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "ODL Complete Line Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Fusion Complete Line Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Specialty Complete Line Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Trimlite Complete Line Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Novatech Quick Ship Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Verre Quick Ship Select"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Novatech Complete Line Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Verre Complete Line Select"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Specialty Quick Ship Glass"
			result = result AndAlso windowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Trimlite Quick Ship Glass"
		End If
		If Not result Then
			' A door glass family found in this list protects the part when ID 22 is present. Any
			' other family, including an unanswered one, leads to rule 6903 and exclusion.
			result = ShortDescriptionIDList.Contains(22) AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Vitre-Art Quick Ship Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Specialty Quick Ship Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Trimlite Quick Ship Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Trimlite Complete Line Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Novatech Complete Line Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "ODL Complete Line Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Verre Complete Line Select"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Novatech Quick Ship Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Vitre-Art Complete Line Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Specialty Complete Line Glass"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Verre Quick Ship Select"
			result = result AndAlso windowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Fusion Complete Line Glass"
		End If
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(6903, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case156(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE156(windowToBind)
		' The part is first excluded unconditionally and logged under 5488. Rule 5491 then
		' re-includes it when the custom interior jamb extension width is positive. For example, a
		' width of 1.5 logs both entries and returns True, while a width of 0 returns False.
		result = True
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(5488, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		' The F suffix makes 0.0 a Single literal. Only a strictly positive width counts as set.
		result = windowInfo.QV2_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.0F
		If result Then
			returnValue = True
			AddHistoryLogEntryFilterRule(5491, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case158(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		'rule 1 if compare text
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE158(windowToBind)
		' The part is excluded when the door knocker question is "Unanswered" or "None". Any real
		' knocker choice keeps it.
		result = windowInfo.QV2_Hardware_DoorKnockerAnswer = "Unanswered"
		If Not result Then
			result = windowInfo.QV2_Hardware_DoorKnockerAnswer = "None"
		End If
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(6438, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case179(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE179(windowToBind)
		' Any assembly other than 217, 126 or 129 makes this first test True and is excluded
		' outright. Those three assemblies are then excluded only by the specific branches below,
		' each reached only while result is still False.
		result = Not (AssemblyID = 217)
		result = result AndAlso AssemblyID <> 126
		result = result AndAlso AssemblyID <> 129
		If Not result Then
			' For assembly 129, any jamb width other than exactly 6 5/8" excludes the part.
			result = AssemblyID = 129 AndAlso windowInfo.QV2_Frame_JambWidthAnswer <> "6 5/8"""
		End If
		If Not result Then
			result = AssemblyID = 126 AndAlso windowInfo.QV3_Frame_InteriorPVCJTrim34Answer <> "3 sides"
			result = result AndAlso windowInfo.QV3_Frame_InteriorPVCJTrim34Answer <> "4 Sides"
		End If
		If Not result Then
			' For assembly 129, only "4 Sides" avoids this exclusion; "3 sides" does not.
			result = AssemblyID = 129 AndAlso windowInfo.QV3_Frame_InteriorPVCJTrim34Answer <> "4 Sides"
		End If
		If Not result Then
			' Assembly 217 is excluded when the series ID is exactly 18 and the extension material
			' is "Aluminum".
			result = AssemblyID = 217 AndAlso windowInfo.iSeriesID = 18 AndAlso windowInfo.QV4_Frame_LumaExtensionMaterialAnswer = "Aluminum"
		End If
		If Not result Then
			' These are exact equality tests on the frame width. 59.375 and 70.375 are exact
			' binary fractions, so they match only when the stored width is precisely that value.
			' For example, assembly 129 with width 70.375 is excluded, while 70.4 is not.
			result = AssemblyID = 129 AndAlso windowInfo.DV5_FrameWidthValue = 59.375F
		End If
		If Not result Then
			result = AssemblyID = 129 AndAlso windowInfo.DV5_FrameWidthValue = 70.375F
		End If
		If Not result Then
			result = AssemblyID = 217 AndAlso windowInfo.DV5_FrameWidthValue = 59.375F
		End If
		If Not result Then
			result = AssemblyID = 217 AndAlso windowInfo.DV5_FrameWidthValue = 70.375F
		End If
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(88090, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case128(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		'rule 1 if compare text
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE128(windowToBind)
		' The first rule excludes any exterior frame material other than "Aluminum Capped
		' Outside". The second rule runs regardless and can also log, but it never restores True.
		result = Not (windowInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside")
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(1184, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		' Rule 52954 applies only to doors whose transom frame material is not "Wood". For other
		' product types it never fires.
		result = windowInfo.iPType = ProductTypes.Door AndAlso windowInfo.QV3_Frame_TransomFrameMaterialAnswer <> "Wood"
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(52954, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case129(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE129(windowToBind)
		' This follows the same lazy evaluate-once pattern used for ICAP546. The part is excluded
		' under rule 71750 when custom condition AcI907Cmto is False.
		If windowInfo.CFNotSet_AcI907Cmto Then
			windowInfo.CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
			windowInfo.CFNotSet_AcI907Cmto = False
		End If
		result = Not windowInfo.CF_AcI907Cmto
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(71750, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
	Private Function CSAssemblyPartFiltering_Case133(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
		Dim returnValue As Boolean = True
		Dim windowToBind As AWindow
		windowToBind = SourceWindow
		Dim result As Boolean
		Dim windowInfo As New WindowInfo_WNPE133(windowToBind)
		' This repeats Case129's check on condition AcI907Cmto with its own wrapper type, but logs
		' the exclusion under rule 71748.
		If windowInfo.CFNotSet_AcI907Cmto Then
			windowInfo.CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
			windowInfo.CFNotSet_AcI907Cmto = False
		End If
		result = Not windowInfo.CF_AcI907Cmto
		If result Then
			returnValue = False
			AddHistoryLogEntryFilterRule(71748, CStr(returnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
		End If
		Return returnValue
	End Function
#End Region 'BomWindowRules_Filter_Pt110

End Class
