Option Strict Off
Option Explicit On
Imports WeltaRia.PKLibrary.NonCS_Pricing

Imports ZALDETIA.Interface.PKInterface
Imports WeltaRia.ClassLibrary
Imports ZALDETIA.PL.SharedLibrary
Imports ZALDETIA.PL.ObjectManager
Imports ZALDETIA.PL.SharedLibrary.CrossCutting
Imports WeltaRia.PKLibrary.NonCS_QtyAlert
Imports WeltaRia.ParadigmPlusObject

Partial Public Class GeneratedScript_Pricing
	Inherits WeltaRia.PKLibrary.NonCS_Pricing

	''' <summary>
	''' Adds Sophistica Deluxe option charges for series 14 to the shared m_CommonPriceMods
	''' rather than to a per-unit container, and logs each one with -1 in the unit slot. Every
	''' charge also needs the Has3SophisticaOptions custom condition. That check comes last in
	''' each chain, so CustomCondition runs only after the cheaper question checks have passed.
	''' </summary>
	<WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R56370(ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB1)

		' Declare local variables that may be used more than once in this procedure.
		Dim fPartialDKConvertValue, fPartialPriceMod As Single
		Dim sParam0, sParam1, sParam2 As String

		sParam0 = ""
		sParam1 = ""
		sParam2 = ""

		' bConditionResult3, bConditionResult5 and bConditionResult9 are sometimes read before
		' this routine assigns them, and they rely on the Boolean default of False. Adding an
		' earlier assignment to any of them changes what the later chains see.
		Dim bConditionResult, bConditionResult1, bConditionResult2, bConditionResult3, bConditionResult4, bConditionResult5, bConditionResult6, bConditionResult7, bConditionResult8, bConditionResult9, bConditionResult10 As Boolean
		' This is the first path for interior capping. It needs a listed jamb width that is
		' answered, visible and not the jamb extension choice, plus a PVC capped interior.
		If winProps.iSeriesID = 14 AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q17_Frame_JambWidth) Then
			bConditionResult2 = True
		Else
			bConditionResult2 = False
		End If
		bConditionResult1 = bConditionResult2
		If bConditionResult1 Then
			If winProps.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth) Then
				bConditionResult4 = True
			Else
				bConditionResult4 = False
			End If
			bConditionResult3 = bConditionResult4
		End If
		' If the jamb width check failed, bConditionResult3 was never assigned and is still
		' False. In that case the interior material check is skipped and bConditionResult5
		' stays False.
		bConditionResult = bConditionResult3
		If bConditionResult Then
			If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
				bConditionResult6 = True
			Else
				bConditionResult6 = False
			End If
			bConditionResult5 = bConditionResult6
		End If
		If bConditionResult5 Then
			' The custom condition result is cached on wrapProps. The CFNotSet flag makes
			' CustomCondition run at most once per wrap, and every later check in this routine
			' reuses the stored value.
			If wrapProps.CFNotSet_Has3SophisticaOptions Then
				wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_Has3SophisticaOptions = False
			End If
			bConditionResult5 = wrapProps.CF_Has3SophisticaOptions
		End If
		' The second path is tried whenever the first path fails. If the first path failed
		' only on Has3SophisticaOptions, this path fails again on the cached value without
		' another CustomCondition call.
		If Not bConditionResult5 Then
			' A custom interior extension width of 0 or less is accepted here. This path does
			' not check the jamb width answer or the visibility of the jamb width question.
			If winProps.iSeriesID = 14 AndAlso winProps.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue <= 0 Then
				bConditionResult8 = True
			Else
				bConditionResult8 = False
			End If
			bConditionResult7 = bConditionResult8
			If bConditionResult7 Then
				If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
					bConditionResult10 = True
				Else
					bConditionResult10 = False
				End If
				bConditionResult9 = bConditionResult10
			End If
			' If the series and width check failed, bConditionResult9 has not been assigned
			' yet and still holds False from its declaration, so False is copied here.
			bConditionResult7 = bConditionResult9
			If bConditionResult7 Then
				If wrapProps.CFNotSet_Has3SophisticaOptions Then
					wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
					wrapProps.CFNotSet_Has3SophisticaOptions = False
				End If
				bConditionResult7 = wrapProps.CF_Has3SophisticaOptions
			End If
			bConditionResult5 = bConditionResult7
		End If
		If bConditionResult5 Then
			'Set Parameter list
			sParam0 = CStr(winProps.iBasePType)
			'Set Parameter list
			sParam1 = CStr(winProps.iPConf)
			'Set Parameter list
			sParam2 = "Sophistica Deluxe PVC Interior Capping"

			'Single level lookup
			'All parameters are provided (3)
			fPartialDKConvertValue = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sParam2, "0", sParam0, sParam1, m_iPriceBookID)

			'PriceMod rounding and assign to output variable
			fPartialPriceMod = fPartialDKConvertValue

			'Append PriceMod for Component
			m_CommonPriceMods.SetPriceModValue("Interior Capping", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Interior Capping", fPartialDKConvertValue, -1, -1, -1, -1, "=", 56362, fPartialPriceMod, False)
		End If
		' Exterior capping never applies to iPType 1, 24 or 25 or to commodity doors. On this
		' first path the jamb width must be answered, must not be the jamb extension choice,
		' and the exterior material must be a visible PVC answer.
		If winProps.iPType <> 1 AndAlso winProps.iSeriesID = 14 Then
			bConditionResult7 = True
		Else
			bConditionResult7 = False
		End If
		If bConditionResult7 Then
			If winProps.iPType <> 24 Then
				bConditionResult9 = True
			Else
				bConditionResult9 = False
			End If
			bConditionResult7 = bConditionResult9
		End If
		If bConditionResult7 Then
			If winProps.iPType <> 25 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer <> "Commodity Door" Then
				bConditionResult9 = True
			Else
				bConditionResult9 = False
			End If
			bConditionResult7 = bConditionResult9
		End If
		If bConditionResult7 Then
			If winProps.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" Then
				bConditionResult9 = True
			Else
				bConditionResult9 = False
			End If
			bConditionResult7 = bConditionResult9
		End If
		If bConditionResult7 Then
			If winProps.QV17_Frame_JambWidthAnswer <> "Unanswered" Then
				bConditionResult9 = True
			Else
				bConditionResult9 = False
			End If
			bConditionResult7 = bConditionResult9
		End If
		' This copy is unconditional, so bConditionResult9 is False whenever the chain above
		' failed. The value left over from the interior capping rules never leaks into this
		' rule.
		bConditionResult9 = bConditionResult7
		If bConditionResult7 Then
			If winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winProps.Q25_Frame_ExteriorFrameMaterial) Then
				bConditionResult10 = True
			Else
				bConditionResult10 = False
			End If
			bConditionResult9 = bConditionResult10
		End If
		If bConditionResult9 Then
			' IsFrameExtended is cached the same way as Has3SophisticaOptions. The charge
			' applies only when the frame is not extended.
			If wrapProps.CFNotSet_IsFrameExtended Then
				wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_IsFrameExtended = False
			End If
			bConditionResult9 = Not wrapProps.CF_IsFrameExtended
		End If
		If bConditionResult9 Then
			If wrapProps.CFNotSet_Has3SophisticaOptions Then
				wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_Has3SophisticaOptions = False
			End If
			bConditionResult9 = wrapProps.CF_Has3SophisticaOptions
		End If
		' On the second path the jamb extension choice is required, with a custom exterior
		' extension depth of 0 or less. The exterior material must be PVC, but its visibility
		' is not checked here. The same unit types, commodity doors and extended frames are
		' excluded as on the first path.
		If Not bConditionResult9 Then
			If winProps.iPType <> 24 AndAlso winProps.iSeriesID = 14 Then
				bConditionResult10 = True
			Else
				bConditionResult10 = False
			End If
			bConditionResult9 = bConditionResult10
			If bConditionResult9 Then
				If winProps.iPType <> 1 Then
					bConditionResult10 = True
				Else
					bConditionResult10 = False
				End If
				bConditionResult9 = bConditionResult10
			End If
			If bConditionResult9 Then
				If winProps.iPType <> 25 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer <> "Commodity Door" Then
					bConditionResult10 = True
				Else
					bConditionResult10 = False
				End If
				bConditionResult9 = bConditionResult10
			End If
			If bConditionResult9 Then
				If winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" Then
					bConditionResult10 = True
				Else
					bConditionResult10 = False
				End If
				bConditionResult9 = bConditionResult10
			End If
			If bConditionResult9 Then
				If winProps.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 0 Then
					bConditionResult10 = True
				Else
					bConditionResult10 = False
				End If
				bConditionResult9 = bConditionResult10
			End If
			If bConditionResult9 Then
				If winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" Then
					bConditionResult10 = True
				Else
					bConditionResult10 = False
				End If
				bConditionResult9 = bConditionResult10
			End If
			If bConditionResult9 Then
				If wrapProps.CFNotSet_IsFrameExtended Then
					wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
					wrapProps.CFNotSet_IsFrameExtended = False
				End If
				bConditionResult9 = Not wrapProps.CF_IsFrameExtended
			End If
			If bConditionResult9 Then
				If wrapProps.CFNotSet_Has3SophisticaOptions Then
					wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
					wrapProps.CFNotSet_Has3SophisticaOptions = False
				End If
				bConditionResult9 = wrapProps.CF_Has3SophisticaOptions
			End If
		End If
		If bConditionResult9 Then
			'Set Parameter list
			sParam0 = CStr(winProps.iPConf)
			'Set Parameter list
			sParam1 = CStr(winProps.iBasePType)
			'Set Parameter list
			sParam2 = "Sophistica Deluxe PVC Exterior Capping"

			'Single level lookup
			'All parameters are provided (3)
			fPartialDKConvertValue = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sParam2, "0", sParam0, sParam1, m_iPriceBookID)

			'PriceMod rounding and assign to output variable
			fPartialPriceMod = fPartialDKConvertValue

			'Append PriceMod for Component
			m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("PVC Exterior Capping", fPartialDKConvertValue, -1, -1, -1, -1, "=", 56363, fPartialPriceMod, False)
		End If
		' Both moulding answers lead to the same lookup attribute and the same "PVC
		' Multipurpose Moulding" key, so they are priced from the same row.
		If winProps.iSeriesID = 14 AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer = "PVC Multipurpose moulding" Then
			bConditionResult5 = True
		Else
			bConditionResult5 = False
		End If
		If bConditionResult5 Then
			If wrapProps.CFNotSet_Has3SophisticaOptions Then
				wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_Has3SophisticaOptions = False
			End If
			bConditionResult5 = wrapProps.CF_Has3SophisticaOptions
		End If
		If Not bConditionResult5 Then
			If winProps.iSeriesID = 14 AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer = "Two Steps PVC Installation moulding with WS guard" Then
				bConditionResult7 = True
			Else
				bConditionResult7 = False
			End If
			bConditionResult5 = bConditionResult7
			If bConditionResult5 Then
				If wrapProps.CFNotSet_Has3SophisticaOptions Then
					wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
					wrapProps.CFNotSet_Has3SophisticaOptions = False
				End If
				bConditionResult5 = wrapProps.CF_Has3SophisticaOptions
			End If
		End If
		If bConditionResult5 Then
			'Set Parameter list
			sParam0 = CStr(winProps.iBasePType)
			'Set Parameter list
			sParam1 = CStr(winProps.iPConf)
			'Set Parameter list
			sParam2 = "Sophistica Deluxe PVC Multipurpose Moulding"

			'Single level lookup
			'All parameters are provided (3)
			fPartialDKConvertValue = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sParam2, "0", sParam0, sParam1, m_iPriceBookID)

			'PriceMod rounding and assign to output variable
			fPartialPriceMod = fPartialDKConvertValue

			'Append PriceMod for Component
			m_CommonPriceMods.SetPriceModValue("PVC Multipurpose Moulding", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("PVC Multipurpose Moulding", fPartialDKConvertValue, -1, -1, -1, -1, "=", 56361, fPartialPriceMod, False)
		End If
		' The charge is a lookup keyed by base product type and configuration. It applies only
		' when the answer text matches exactly.
		If winProps.iSeriesID = 14 AndAlso winProps.QV103_Hardware_Level40SecurityPackageAnswer = "Level 40 Security Package" Then
			bConditionResult5 = True
		Else
			bConditionResult5 = False
		End If
		If bConditionResult5 Then
			If wrapProps.CFNotSet_Has3SophisticaOptions Then
				wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_Has3SophisticaOptions = False
			End If
			bConditionResult5 = wrapProps.CF_Has3SophisticaOptions
		End If
		If bConditionResult5 Then
			'Set Parameter list
			sParam0 = CStr(winProps.iBasePType)
			'Set Parameter list
			sParam1 = CStr(winProps.iPConf)
			'Set Parameter list
			sParam2 = "Sophistica Deluxe Level 40 Security Package"

			'Single level lookup
			'All parameters are provided (3)
			fPartialDKConvertValue = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sParam2, "0", sParam0, sParam1, m_iPriceBookID)

			'PriceMod rounding and assign to output variable
			fPartialPriceMod = fPartialDKConvertValue

			'Append PriceMod for Component
			m_CommonPriceMods.SetPriceModValue("Level 40 Security Package", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Level 40 Security Package", fPartialDKConvertValue, -1, -1, -1, -1, "=", 56365, fPartialPriceMod, False)
		End If
		' In Visual Basic a doubled quote inside a string is one literal quote, so the answer
		' must read 1 1/2" including the inch mark. This thickness is a flat 19 with no
		' lookup.
		If winProps.iSeriesID = 14 AndAlso winProps.QV14_Frame_FrameThicknessAnswer = "1 1/2""" AndAlso IsVisible(winProps.Q14_Frame_FrameThickness) Then
			bConditionResult5 = True
		Else
			bConditionResult5 = False
		End If
		If bConditionResult5 Then
			If wrapProps.CFNotSet_Has3SophisticaOptions Then
				wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_Has3SophisticaOptions = False
			End If
			bConditionResult5 = wrapProps.CF_Has3SophisticaOptions
		End If
		If bConditionResult5 Then
			fPartialDKConvertValue = 0
			'Apply Variable
			fPartialDKConvertValue = fPartialDKConvertValue + 19
			'PriceMod itself does not need rounding and already ready to use
			fPartialPriceMod = fPartialDKConvertValue
			'No parameter, just append the value for the current Variable
			m_CommonPriceMods.SetPriceModValue("Frame Thickness", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Frame Thickness", fPartialDKConvertValue, -1, -1, -1, -1, "=", 56366, fPartialPriceMod, False)
		End If
		' A 1 5/8" frame is a flat 29. Both thickness rules write the "Frame Thickness" key,
		' but one answer cannot match both texts, so at most one of them applies per call.
		If winProps.iSeriesID = 14 AndAlso winProps.QV14_Frame_FrameThicknessAnswer = "1 5/8""" AndAlso IsVisible(winProps.Q14_Frame_FrameThickness) Then
			bConditionResult5 = True
		Else
			bConditionResult5 = False
		End If
		If bConditionResult5 Then
			If wrapProps.CFNotSet_Has3SophisticaOptions Then
				wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_Has3SophisticaOptions = False
			End If
			bConditionResult5 = wrapProps.CF_Has3SophisticaOptions
		End If
		If bConditionResult5 Then
			fPartialDKConvertValue = 0
			'Apply Variable
			fPartialDKConvertValue = fPartialDKConvertValue + 29
			'PriceMod itself does not need rounding and already ready to use
			fPartialPriceMod = fPartialDKConvertValue
			'No parameter, just append the value for the current Variable
			m_CommonPriceMods.SetPriceModValue("Frame Thickness", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Frame Thickness", fPartialDKConvertValue, -1, -1, -1, -1, "=", 56367, fPartialPriceMod, False)
		End If
		' The capping clip needs an answered exterior material other than PVC, and "No
		' Multipurpose Moulding". Because of this it can never apply together with exterior
		' capping, which needs PVC, or with the multipurpose moulding charge, which needs one
		' of the two moulding answers.
		If winProps.iSeriesID = 14 AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer <> "PVC" Then
			bConditionResult7 = True
		Else
			bConditionResult7 = False
		End If
		If bConditionResult7 Then
			If winProps.QV25_Frame_ExteriorFrameMaterialAnswer <> "Unanswered" Then
				bConditionResult8 = True
			Else
				bConditionResult8 = False
			End If
			bConditionResult7 = bConditionResult8
		End If
		If bConditionResult7 Then
			If winProps.QV22_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" Then
				bConditionResult8 = True
			Else
				bConditionResult8 = False
			End If
			bConditionResult7 = bConditionResult8
		End If
		If bConditionResult7 Then
			If wrapProps.CFNotSet_Has3SophisticaOptions Then
				wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
				wrapProps.CFNotSet_Has3SophisticaOptions = False
			End If
			bConditionResult7 = wrapProps.CF_Has3SophisticaOptions
		End If
		If bConditionResult7 Then
			'Set Parameter list
			sParam0 = CStr(winProps.iBasePType)
			'Set Parameter list
			sParam1 = CStr(winProps.iPConf)
			'Set Parameter list
			sParam2 = "Sophistica Deluxe PVC Capping Clip"

			'Single level lookup
			'All parameters are provided (3)
			fPartialDKConvertValue = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sParam2, "0", sParam0, sParam1, m_iPriceBookID)

			'PriceMod rounding and assign to output variable
			fPartialPriceMod = fPartialDKConvertValue

			'Append PriceMod for Component
			m_CommonPriceMods.SetPriceModValue("Capping Clip", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Capping Clip", fPartialDKConvertValue, -1, -1, -1, -1, "=", 56360, fPartialPriceMod, False)
		End If
	End Sub

	''' <summary>
	''' Sets the charges for one unit in winPMC and logs each one with iUnit. Nine components
	''' are always written, starting with base price. Shipping and Handling is then set to 158,
	''' followed by the client-specific shipping and the paint moulding charges.
	''' </summary>
	<WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R66443(ByVal wrapProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

		' Declare local variables that may be used more than once in this procedure.
		Dim fPartialDKConvertValue, fPartialPriceMod As Single

		'Append PriceMod for Component
		If True Then
			' No rounding is applied, so fPartialPriceMod always equals
			' fPartialDKConvertValue, and both history arguments carry the same number.
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Base Price", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Base Price", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66442, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			' Each of these components is written as 0 with its own history entry on every
			' call, whatever the unit's answers are.
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Non-Stock Slab Upcharge", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Non-Stock Slab Upcharge", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66444, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Hinge Price", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Hinge Price", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66445, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Door Knocker Price", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Door Knocker Price", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66446, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Finial Price", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Finial Price", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66449, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			' This is the only history entry in this file whose final argument is True. Keep
			' it paired with this component if the order of the entries changes.
			winPMC.SetPriceModValue("Pref. Selection Disc.:Preferred QC pricing in ON", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Pref. Selection Disc.:Preferred QC pricing in ON", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66530, fPartialPriceMod, True)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Pref. Selection Disc.", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Pref. Selection Disc.", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66529, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Custom Slab Width", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Custom Slab Width", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66528, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			fPartialPriceMod = fPartialDKConvertValue
			winPMC.SetPriceModValue("Peep Site Price", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Peep Site Price", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66447, fPartialPriceMod, False)

			'Append PriceMod for Component
			fPartialDKConvertValue = 0
			'Apply Variable
			fPartialDKConvertValue = fPartialDKConvertValue + 158
			'PriceMod itself does not need rounding and already ready to use
			fPartialPriceMod = fPartialDKConvertValue
			'No parameter, just append the value for the current Variable
			winPMC.SetPriceModValue("Shipping and Handling", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Shipping and Handling", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66561, fPartialPriceMod, False)
		End If
		' The client checks are chained as an OR and stop at the first one that is true.
		' Checks after that point are not evaluated, and their CFNotSet flags stay set.
		Dim bConditionResult, bConditionResult1, bConditionResult2, bConditionResult3 As Boolean
		' These client results are cached on winProps, so they are evaluated per unit.
		' Has3SophisticaOptions in the other routine is cached per wrap instead.
		If winProps.CFNotSet_IsClientGroupN1285 Then
			winProps.CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsClientGroupN1285 = False
		End If
		bConditionResult = winProps.CF_IsClientGroupN1285
		If Not bConditionResult Then
			If winProps.CFNotSet_IsClientIDA8000 Then
				winProps.CF_IsClientIDA8000 = CustomCondition("IsClientIDA8000", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsClientIDA8000 = False
			End If
			bConditionResult = winProps.CF_IsClientIDA8000
		End If
		If Not bConditionResult Then
			If winProps.CFNotSet_IsClientIDA2040 Then
				winProps.CF_IsClientIDA2040 = CustomCondition("IsClientIDA2040", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsClientIDA2040 = False
			End If
			bConditionResult = winProps.CF_IsClientIDA2040
		End If
		If Not bConditionResult Then
			If winProps.CFNotSet_IsClientIDV1047 Then
				winProps.CF_IsClientIDV1047 = CustomCondition("IsClientIDV1047", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsClientIDV1047 = False
			End If
			bConditionResult = winProps.CF_IsClientIDV1047
		End If
		' Shipping and Handling is written a second time here with 43, after the flat 158
		' above. The pricing history then holds two Shipping and Handling entries for this
		' unit.
		If bConditionResult Then
			fPartialDKConvertValue = 0
			'Apply Variable
			fPartialDKConvertValue = fPartialDKConvertValue + 43
			'PriceMod itself does not need rounding and already ready to use
			fPartialPriceMod = fPartialDKConvertValue
			'No parameter, just append the value for the current Variable
			winPMC.SetPriceModValue("Shipping and Handling", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Shipping and Handling", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 84660, fPartialPriceMod, False)
		End If
		' Painting one side only, exterior or interior, adds 38 for paint glass moulding. Both
		' rules require the paint question to be visible, so a hidden question adds nothing
		' even when it holds an answer.
		If winProps.QV42_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) Then
			bConditionResult1 = True
		Else
			bConditionResult1 = False
		End If
		If Not bConditionResult1 Then
			If winProps.QV42_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) Then
				bConditionResult3 = True
			Else
				bConditionResult3 = False
			End If
			bConditionResult1 = bConditionResult3
		End If
		If bConditionResult1 Then
			fPartialDKConvertValue = 0
			'Apply Variable
			fPartialDKConvertValue = fPartialDKConvertValue + 38
			'PriceMod itself does not need rounding and already ready to use
			fPartialPriceMod = fPartialDKConvertValue
			'No parameter, just append the value for the current Variable
			winPMC.SetPriceModValue("Paint - Glass Moulding", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Paint - Glass Moulding", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66533, fPartialPriceMod, False)
		End If
		' Painting both sides adds 76, which is twice the single-side 38, whether the colours
		' match or differ. This rule writes the same "Paint - Glass Moulding" key as the
		' single-side rule, but the answer texts do not overlap, so at most one paint charge
		' applies.
		If winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) Then
			bConditionResult1 = True
		Else
			bConditionResult1 = False
		End If
		If Not bConditionResult1 Then
			If winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint) Then
				bConditionResult3 = True
			Else
				bConditionResult3 = False
			End If
			bConditionResult1 = bConditionResult3
		End If
		If bConditionResult1 Then
			fPartialDKConvertValue = 0
			'Apply Variable
			fPartialDKConvertValue = fPartialDKConvertValue + 76
			'PriceMod itself does not need rounding and already ready to use
			fPartialPriceMod = fPartialDKConvertValue
			'No parameter, just append the value for the current Variable
			winPMC.SetPriceModValue("Paint - Glass Moulding", fPartialDKConvertValue)

			'Attach PricingHistory for the Component for the current unit
			AddPricingHistory("Paint - Glass Moulding", fPartialDKConvertValue, iUnit, -1, -1, -1, "=", 66534, fPartialPriceMod, False)
		End If
	End Sub

End Class
