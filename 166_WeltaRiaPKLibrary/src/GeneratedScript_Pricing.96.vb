' Sets glass price modifiers on a window's PriceModContainer from its product type, series,
' answers to configuration questions and frame dimensions. Each rule writes a value with
' SetPriceModValue and then logs it with AddPricingHistory, passing the same modifier name, a rule
' number and the operator "=" or "x". Rules that write the same modifier overwrite one another, so
' the last matching If block in a method decides the final value. R64808 prices "Low E Argon
' Glass" on its own. R84711 presets both LowE-Plus modifiers and dispatches on glazing method.
' R85875 then branches by base product type, R85876 by width band and R85877 or R85880 by height,
' before R85875 doubles and zeroes the results.
Imports WeltaRia
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing


	''' <summary>
	''' Starts "Low E Argon Glass" at zero, then tests each rule in order, so a later match replaces
	''' an earlier price. Matching lookup rules use the price book in m_iPriceBookID. The final
	''' block forces zero for series 6, and for tall Standard-branded series 5 or 21 units, even
	''' when a lookup above has already set a price.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R64808(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fLastValue As Single, fPrice As Single
		' This block always runs, so a unit that matches no later rule is priced at zero for this
		' modifier.
		If True Then
			fPrice = 0.0F
			fLastValue = fPrice
			winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
			AddPricingHistory("Low E Argon Glass", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 63832, fLastValue)
		End If
		' IsNullOrEmpty is checked before IndexOf so that a missing answer does not call IndexOf
		' on Nothing. The "Low-E" match ignores case, but the V-Groove Low-E/Argon answer is
		' excluded by an exact comparison.
		If winProps.iPType = ProductTypes.TS2 AndAlso winProps.iSeriesID = 5 AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q36_Glass_GlassType) Then
			If winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" Then
				' The width comes from the container's containing unit, not from the DV5 frame
				' width that the LowE-Plus rules below use.
				fPrice = winPMC.ContainingUnit.Width
				' The width read on the previous line is passed as the lookup dimension, and the
				' looked-up amount replaces it as the price.
				fPrice = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", fPrice, 0.0F, , m_iPriceBookID)
				fLastValue = fPrice
				winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
				AddPricingHistory("Low E Argon Glass", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 63833, fLastValue)
			End If
		End If
		' AndAlso binds tighter than OrElse in VB, so this condition is two alternatives: TMS2 in
		' series 5 or in series 21. Both exclude the two center-panel operating answers. Unlike
		' the TS2 rule, neither alternative checks that the glass question is visible.
		If winProps.iPType = ProductTypes.TMS2 AndAlso winProps.iSeriesID = 5 AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" OrElse winProps.iPType = ProductTypes.TMS2 AndAlso winProps.iSeriesID = 21 AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" Then
			fPrice = winPMC.ContainingUnit.Width
			fPrice = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple", "0", fPrice, 0.0F, , m_iPriceBookID)
			fLastValue = fPrice
			winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
			AddPricingHistory("Low E Argon Glass", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 65083, fLastValue)
		End If
		' Four OrElse alternatives cover TMS2 series 5 or 21 with a center panel operating left or
		' right and a visible Q32. Those answers are excluded by the previous rule, so at most one
		' of the two TMS2 lookups applies. In the second alternative the V-Groove inequality runs
		' before the null check, which does no harm because VB string comparison treats Nothing as
		' an empty string.
		If winProps.iPType = ProductTypes.TMS2 AndAlso winProps.iSeriesID = 5 AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" OrElse winProps.iPType = ProductTypes.TMS2 AndAlso winProps.iSeriesID = 5 AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse winProps.iPType = ProductTypes.TMS2 AndAlso winProps.iSeriesID = 21 AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" OrElse winProps.iPType = ProductTypes.TMS2 AndAlso winProps.iSeriesID = 21 AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" Then
			fPrice = winPMC.ContainingUnit.Width
			fPrice = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple OXO", "0", fPrice, 0.0F, , m_iPriceBookID)
			fLastValue = fPrice
			winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
			AddPricingHistory("Low E Argon Glass", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 76183, fLastValue)
		End If
		' Two alternatives, TFS2 in series 5 or series 21. Both require a visible glass question
		' whose answer contains "low-E" in any case and is not the V-Groove answer.
		If winProps.iPType = ProductTypes.TFS2 AndAlso winProps.iSeriesID = 5 AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q36_Glass_GlassType) AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" OrElse winProps.iPType = ProductTypes.TFS2 AndAlso winProps.iSeriesID = 21 AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q36_Glass_GlassType) AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" Then
			fPrice = winPMC.ContainingUnit.Width
			fPrice = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Quad", "0", fPrice, 0.0F, , m_iPriceBookID)
			fLastValue = fPrice
			winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
			AddPricingHistory("Low E Argon Glass", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 66214, fLastValue)
		End If
		' Series 6 matches with no other test, because OrElse splits the condition. Series 5 needs
		' a height above 81.1875, so 81.25 matches and 81.1875 does not. Series 21 needs a height
		' above 81.5. Both also require a visible Standard branding answer. Because this block
		' runs last, it overrides any lookup price set above.
		If winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 5 AndAlso winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree) AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding) OrElse winProps.iSeriesID = 21 AndAlso winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree) AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding) Then
			fPrice = 0.0F
			fLastValue = fPrice
			winPMC.SetPriceModValue("Low E Argon Glass", fPrice)
			AddPricingHistory("Low E Argon Glass", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 65463, fLastValue)
		End If
	End Sub

	''' <summary>
	''' Presets Stock and Non-Stock to 999998 before dispatching. A unit whose sub-rules never
	''' replace a modifier keeps that value. "Double - Sealed Unit" goes to R85875 and "Triple -
	''' Sealed Unit" to R88397. Series 2 must also have a visible door model of "Prima".
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R84711(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fLastValue As Single, fPrice As Single
		If True Then
			fPrice = 0.0F
			fPrice = fPrice + 999998
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85932, fLastValue)
			fPrice = 0.0F
			fPrice = fPrice + 999998
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85933, fLastValue)
		End If
		' One glazing answer cannot equal both strings, so this dispatch and the one below never
		' both run.
		If winProps.iSeriesID = 4 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 5 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 2 AndAlso winProps.QV38_Garden_DoorModelAnswer = "Prima" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 19 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 6 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
			GeneratePriceMods_PB7_R85875(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iSeriesID = 4 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 5 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 2 AndAlso winProps.QV38_Garden_DoorModelAnswer = "Prima" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 19 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iSeriesID = 6 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
			GeneratePriceMods_PB7_R88397(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' The order of steps matters. The product-type sub-rules set both modifiers to a banded price,
	''' then Non-Stock is doubled, then one of the two is zeroed according to IsIGLOOStockSize.
	''' Example: TS2, width 50, height 80 gives 505 for both, and Non-Stock becomes 1010. A stock
	''' size then leaves Stock 505 and Non-Stock 0, and a non-stock size leaves Stock 0 and
	''' Non-Stock 1010. If no band matches, Non-Stock becomes 2 × 999998 = 1999996.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R85875(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fLastValue As Single, fPrice As Single
		' Branches on iBasePType, whereas R64808 tests iPType.
		If winProps.iBasePType = ProductTypes.TS2 Then
			GeneratePriceMods_PB7_R85876(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iBasePType = ProductTypes.TMS2 Then
			GeneratePriceMods_PB7_R85889(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iBasePType = ProductTypes.TFS2 Then
			GeneratePriceMods_PB7_R85902(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If True Then
			fPrice = 0.0F
			fPrice = fPrice + 2
			' fLastValue keeps the factor 2, taken before the multiply. The "x" history entry
			' therefore records the factor, while "=" entries record the price itself.
			fLastValue = fPrice
			fPrice = fPrice * winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "x", 85929, fLastValue)
		End If
		' The custom condition is evaluated lazily once and cached on winProps, with CFNotSet
		' cleared. The second guard below finds the flag already cleared, so both zeroing
		' decisions use the same result.
		If winProps.CFNotSet_IsIGLOOStockSize Then
			winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsIGLOOStockSize = False
		End If
		' This test and the one below are complementary, so exactly one of Stock and Non-Stock is
		' zeroed.
		If winProps.CF_IsIGLOOStockSize Then
			fPrice = 0.0F
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85930, fLastValue)
		End If
		If winProps.CFNotSet_IsIGLOOStockSize Then
			winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsIGLOOStockSize = False
		End If
		If Not winProps.CF_IsIGLOOStockSize Then
			fPrice = 0.0F
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85931, fLastValue)
		End If
	End Sub

	''' <summary>
	''' Selects one TS2 width band: up to 59.375, then up to 70.375, then up to 83.375, then above
	''' 83.375. Each upper bound is inclusive, so a width of 70.375 goes to R85880. If the width
	''' question is not visible, no band matches and both modifiers keep their earlier values.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R85876(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV5_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			GeneratePriceMods_PB7_R85877(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV5_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			GeneratePriceMods_PB7_R85880(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV5_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			GeneratePriceMods_PB7_R85883(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV5_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			GeneratePriceMods_PB7_R85886(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' For the narrowest band, a height up to 81.1875 gives 505 and a taller unit gives 662. Both
	''' modifiers get the same value, and R85875 then separates them. If the height question is not
	''' visible, neither block runs.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R85877(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fLastValue As Single, fPrice As Single
		If winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
			fPrice = 0.0F
			fPrice = fPrice + 505
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85878, fLastValue)
			fPrice = 0.0F
			fPrice = fPrice + 505
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85909, fLastValue)
		End If
		If winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
			fPrice = 0.0F
			fPrice = fPrice + 662
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85879, fLastValue)
			fPrice = 0.0F
			fPrice = fPrice + 662
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85910, fLastValue)
		End If
	End Sub

	''' <summary>
	''' For the second width band the prices are 600 and 784, split at the same 81.1875 height.
	''' Example: width 65, height 82 gives 784 for each modifier, and R85875 then doubles Non-Stock
	''' to 1568.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R85880(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fLastValue As Single, fPrice As Single
		If winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
			fPrice = 0.0F
			fPrice = fPrice + 600
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85881, fLastValue)
			fPrice = 0.0F
			fPrice = fPrice + 600
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85911, fLastValue)
		End If
		If winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
			fPrice = 0.0F
			fPrice = fPrice + 784
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85882, fLastValue)
			fPrice = 0.0F
			fPrice = fPrice + 784
			fLastValue = fPrice
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fPrice)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", fPrice, CSng(iUnit), -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 85912, fLastValue)
		End If
	End Sub

End Class
