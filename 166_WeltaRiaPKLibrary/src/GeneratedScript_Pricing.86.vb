' Computes price modifiers for slider windows: each routine reads answers and dimensions from
' winProps, writes named values into the PriceModContainer passed as winPMC, and passes every
' change to AddPricingHistory with an operator symbol, a numeric identifier and the value before
' combining. R64489 and R62936 pick one width-band routine by product type, and each band routine
' overwrites "Base Price" with a fixed amount for the band that holds the frame width; R64489 then
' scales that price by 0.95 for one series and glazing answer. R66190 and R66188 price Low-E glass
' from a width-keyed table lookup, setting the value for the exterior panel and adding for the
' interior one. R90640, R66198 and R66197 multiply the current Bronze and Grey glass values by a
' fixed factor, so their effect depends on what was stored before they run. R63053 dispatches on
' the interior frame material answer.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Data


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Non-PriceMod code"
#Region "Generated PriceMod code"
	
	''' <summary>
	''' Sets Base Price for three slider product types by delegating to a width-band routine, then,
	''' for series 1 with single exterior and interior glazing, applies a 0.95 factor to whatever
	''' Base Price the band routine left.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R64489(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		' The three product-type checks compare one property against different values, so at most
		' one band routine runs per call; any other type goes straight to the multiplier check.
		If winProps.iPType = ProductTypes.piSlider2plus2 Then
			GeneratePriceMods_PB7_R64491(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If winProps.iPType = ProductTypes.piSlider2plus1 Then
			GeneratePriceMods_PB7_R64495(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If winProps.iPType = ProductTypes.piSlider3pnl Then
			GeneratePriceMods_PB7_R64499(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		' The glazing answer must match exactly and its question must be visible; series IDs other
		' than 1 leave Base Price untouched here.
		If (winProps.iSeriesID = 1) AndAlso (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			
			Dim pmValueSum As Single
			pmValueSum = 0
			
			' pmValueSum starts at zero and receives the factor, so the running total here is the
			' multiplier itself rather than a price.
			pmValueSum += 0.95F

			' Keeps the factor before it is multiplied in, so AddPricingHistory receives both 0.95
			' and the resulting price; for a piSlider2plus2 unit of width 65 the band routine
			' stores 6801 and this step stores about 6460.95.
			Dim dblPreMultValue As Single = pmValueSum
			pmValueSum *= winPMC.GetPriceModValue("Base Price")
			
			winPMC.SetPriceModValue("Base Price", pmValueSum)
			' The "x" operator marks this entry as a multiplication of the existing value rather
			' than an assignment.
			Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "x", 72273, dblPreMultValue, False)
			
		End If
		
	End Sub
	
	''' <summary>
	''' Assigns an absolute Base Price from three width bands: above 0 up to 59.375, above 59.375 up
	''' to 70.375, and above 70.375 up to 83.375; widths of 0 or less, widths above 83.375, or a
	''' hidden width question leave Base Price as it was.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R64491(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		' Each band's lower bound is strict and its upper bound inclusive, so a width of exactly
		' 59.375 falls into the first band only and two bands can never both fire.
		If (winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				' The band amount replaces the previous Base Price outright; pmValueSum is not
				' combined with the container's existing value.
				pmValueSum += 6250

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				' The "=" operator records an assignment; the pre-multiplication value equals the
				' stored value because no factor is applied.
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 63504, dblPreMultValue, False)
				
			End If
		End If
			
		' Example: a width of 65 passes the first outer test but fails its inner one (65 >
		' 59.375), then passes both tests here, so Base Price becomes 6801.
		If (winProps.DV5_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 6801

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64492, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 8029

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64501, dblPreMultValue, False)
				
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Same band scheme for a second slider type with wider limits: up to 91.625 gives 10057, up to
	''' 102.625 gives 10795, up to 122.125 gives 12118; anything else sets nothing.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R64495(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If (winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 91.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 10057

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64497, dblPreMultValue, False)
				
			End If
		End If
			
		' A width of exactly 91.625 stays in the previous band because this outer test requires
		' strictly greater.
		If (winProps.DV5_FrameWidthValue > 91.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 102.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 10795

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64494, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 102.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 122.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 12118

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64496, dblPreMultValue, False)
				
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Two bands for the third slider type: above 0 up to 116.4375 gives 11946 and above that up to
	''' 138.4375 gives 12691; wider frames leave Base Price unchanged.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R64499(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If (winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 116.4375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 11946

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64498, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 116.4375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 138.4375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 12691

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64500, dblPreMultValue, False)
				
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Dispatches on product type like R64489 but to a second set of band routines with higher
	''' amounts, and applies no multiplier afterward.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R62936(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If winProps.iPType = ProductTypes.piSlider2plus2 Then
			GeneratePriceMods_PB7_R64504(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If winProps.iPType = ProductTypes.piSlider2plus1 Then
			GeneratePriceMods_PB7_R64490(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If winProps.iPType = ProductTypes.piSlider3pnl Then
			GeneratePriceMods_PB7_R64511(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
	End Sub
	
	''' <summary>
	''' Same band limits as R64491 (59.375, 70.375, 83.375) with amounts 7083, 7727 and 9124; a
	''' width of 80 fails the first two inner tests and lands in the third band, storing 9124.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R64504(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If (winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 7083

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64503, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 7727

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64502, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 9124

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64493, dblPreMultValue, False)
				
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Same limits as R64495 (91.625, 102.625, 122.125) with amounts 11439, 12265 and 13774.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R64490(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If (winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 91.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 11439

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64508, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 91.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 102.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 12265

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64507, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 102.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 122.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 13774

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64506, dblPreMultValue, False)
				
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Same limits as R64499 (116.4375, 138.4375) with amounts 13583 and 14433.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R64511(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If (winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 116.4375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 13583

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64510, dblPreMultValue, False)
				
			End If
		End If
			
		If (winProps.DV5_FrameWidthValue > 116.4375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			If (winProps.DV5_FrameWidthValue <= 138.4375) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
				
				Dim pmValueSum As Single
				pmValueSum = 0
				
				pmValueSum += 14433

				Dim dblPreMultValue As Single = pmValueSum
				
				winPMC.SetPriceModValue("Base Price", pmValueSum)
				Me.AddPricingHistory("Base Price", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "=", 64509, dblPreMultValue, False)
				
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Prices Low-E glass per panel from a table lookup keyed by the unit width; the exterior panel
	''' sets the value and the interior panel adds to it, so when both panels qualify the stored
	''' value is twice the looked-up amount.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66190(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		Dim prcReturnCode As PricingReturnCodes
		
		' OrElse short-circuits, so a Nothing or empty answer is rejected before IndexOf runs; the
		' answer must then contain "Low-E" in any letter case and its question must be visible.
		If (Not (String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) OrElse winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then
			' An answer of exactly "V-Groove, Low-E/Argon" contains "Low-E" yet is excluded here,
			' so it never reaches the lookup.
			If (winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then
				
				Dim dblPreMultValue, strLookup As Single
				
				' The unit width is loaded into strLookup and passed as the lookup argument; the
				' same variable then receives the looked-up amount.
				strLookup = winPMC.ContainingUnit.Width
				' prcReturnCode is set to NoRound immediately before each lookup rather than once
				' for the whole routine.
				prcReturnCode = PricingReturnCodes.NoRound
				strLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon", "0", strLookup, 0, prcReturnCode, m_iPriceBookID)

				dblPreMultValue = strLookup
				
				' Assignment for the exterior panel: any earlier Low E Argon Glass value is
				' replaced.
				winPMC.SetPriceModValue("Low E Argon Glass", strLookup)
				Me.AddPricingHistory("Low E Argon Glass", strLookup, iUnit, -1, SubUnitTypes.st_None, -1, "=", 63518, dblPreMultValue, False)
				
			End If
			
		End If
		
		If (Not (String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) OrElse winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then
			If (winProps.QV10_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then
				
				Dim dblPreMultValue, strLookup As Single
				
				strLookup = winPMC.ContainingUnit.Width
				prcReturnCode = PricingReturnCodes.NoRound
				strLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon", "0", strLookup, 0, prcReturnCode, m_iPriceBookID)

				dblPreMultValue = strLookup
				' The interior panel adds its amount to the current value, which is the exterior
				' amount if the first block ran, or whatever was stored before this routine
				' otherwise; dblPreMultValue still holds just the interior amount for the history
				' entry.
				strLookup += winPMC.GetPriceModValue("Low E Argon Glass")
				
				winPMC.SetPriceModValue("Low E Argon Glass", strLookup)
				Me.AddPricingHistory("Low E Argon Glass", strLookup, iUnit, -1, SubUnitTypes.st_None, -1, "+", 63522, dblPreMultValue, False)
				
			End If
			
		End If
		
	End Sub
	
	''' <summary>
	''' Identical to R66190 except the lookup table name ends in "Quad"; it writes the same "Low E
	''' Argon Glass" entry, so if both routines run on one container and the exterior panel
	''' qualifies, the later exterior assignment discards the earlier total.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66188(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		Dim prcReturnCode As PricingReturnCodes
		
		If (Not (String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) OrElse winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then
			If (winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then
				
				Dim dblPreMultValue, strLookup As Single
				
				strLookup = winPMC.ContainingUnit.Width
				prcReturnCode = PricingReturnCodes.NoRound
				strLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon Quad", "0", strLookup, 0, prcReturnCode, m_iPriceBookID)

				dblPreMultValue = strLookup
				
				winPMC.SetPriceModValue("Low E Argon Glass", strLookup)
				Me.AddPricingHistory("Low E Argon Glass", strLookup, iUnit, -1, SubUnitTypes.st_None, -1, "=", 66187, dblPreMultValue, False)
				
			End If
			
		End If
		
		If (Not (String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) OrElse winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then
			If (winProps.QV10_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then
				
				Dim dblPreMultValue, strLookup As Single
				
				strLookup = winPMC.ContainingUnit.Width
				prcReturnCode = PricingReturnCodes.NoRound
				strLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon Quad", "0", strLookup, 0, prcReturnCode, m_iPriceBookID)

				dblPreMultValue = strLookup
				strLookup += winPMC.GetPriceModValue("Low E Argon Glass")
				
				winPMC.SetPriceModValue("Low E Argon Glass", strLookup)
				Me.AddPricingHistory("Low E Argon Glass", strLookup, iUnit, -1, SubUnitTypes.st_None, -1, "+", 66189, dblPreMultValue, False)
				
			End If
			
		End If
		
	End Sub
	
	''' <summary>
	''' Unconditionally doubles the current Bronze Glass and Grey Glass values, passing each product
	''' through Round with 1 and RoundingDirections.Up before storing it.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R90640(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If True Then
			
			Dim pmValueSum As Single
			pmValueSum = 0
			
			pmValueSum += 2

			Dim dblPreMultValue As Single = pmValueSum
			' The factor multiplies the container's current value, so a stored 0 stays 0 and a
			' value set by an earlier routine is scaled, not replaced.
			pmValueSum *= winPMC.GetPriceModValue("Bronze Glass")
			' Rounding comes after the multiplication, so AddPricingHistory receives the rounded
			' result alongside the unrounded factor 2.
			pmValueSum = Round(pmValueSum, 1, RoundingDirections.Up)
			
			winPMC.SetPriceModValue("Bronze Glass", pmValueSum)
			Me.AddPricingHistory("Bronze Glass", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "x", 63520, dblPreMultValue, False)
		
		End If
		
		If True Then
			
			Dim pmValueSum As Single
			pmValueSum = 0
			
			pmValueSum += 2

			Dim dblPreMultValue As Single = pmValueSum
			pmValueSum *= winPMC.GetPriceModValue("Grey Glass")
			pmValueSum = Round(pmValueSum, 1, RoundingDirections.Up)
			
			winPMC.SetPriceModValue("Grey Glass", pmValueSum)
			Me.AddPricingHistory("Grey Glass", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "x", 90641, dblPreMultValue, False)
		
		End If
		
	End Sub
	
	''' <summary>
	''' Triples Grey Glass and then Bronze Glass; because each multiplier routine scales the current
	''' value, running R90640 and this one on the same container scales each value by 6 overall,
	''' e.g. 10 becomes 20 then 60 before any rounding effect.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66198(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If True Then
			
			Dim pmValueSum As Single
			pmValueSum = 0
			
			pmValueSum += 3

			Dim dblPreMultValue As Single = pmValueSum
			pmValueSum *= winPMC.GetPriceModValue("Grey Glass")
			pmValueSum = Round(pmValueSum, 1, RoundingDirections.Up)
			
			winPMC.SetPriceModValue("Grey Glass", pmValueSum)
			Me.AddPricingHistory("Grey Glass", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "x", 63525, dblPreMultValue, False)
		
		End If
		
		If True Then
			
			Dim pmValueSum As Single
			pmValueSum = 0
			
			pmValueSum += 3

			Dim dblPreMultValue As Single = pmValueSum
			pmValueSum *= winPMC.GetPriceModValue("Bronze Glass")
			pmValueSum = Round(pmValueSum, 1, RoundingDirections.Up)
			
			winPMC.SetPriceModValue("Bronze Glass", pmValueSum)
			Me.AddPricingHistory("Bronze Glass", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "x", 90642, dblPreMultValue, False)
		
		End If
		
	End Sub
	
	''' <summary>
	''' Same as R90640 with a factor of 4 for Bronze Glass and Grey Glass; the two blocks touch
	''' different entries, so their order changes neither result.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66197(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If True Then
			
			Dim pmValueSum As Single
			pmValueSum = 0
			
			pmValueSum += 4

			Dim dblPreMultValue As Single = pmValueSum
			pmValueSum *= winPMC.GetPriceModValue("Bronze Glass")
			pmValueSum = Round(pmValueSum, 1, RoundingDirections.Up)
			
			winPMC.SetPriceModValue("Bronze Glass", pmValueSum)
			Me.AddPricingHistory("Bronze Glass", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "x", 66193, dblPreMultValue, False)
		
		End If
		
		If True Then
			
			Dim pmValueSum As Single
			pmValueSum = 0
			
			pmValueSum += 4

			Dim dblPreMultValue As Single = pmValueSum
			pmValueSum *= winPMC.GetPriceModValue("Grey Glass")
			pmValueSum = Round(pmValueSum, 1, RoundingDirections.Up)
			
			winPMC.SetPriceModValue("Grey Glass", pmValueSum)
			Me.AddPricingHistory("Grey Glass", pmValueSum, iUnit, -1, SubUnitTypes.st_None, -1, "x", 66194, dblPreMultValue, False)
		
		End If
		
	End Sub
	
	''' <summary>
	''' Hands off to R90687 when the interior frame material answer is exactly "Wood Inside" and to
	''' R90688 when it is "PVC Capped Inside"; the answers differ, so at most one runs, and a hidden
	''' question or any other answer adds nothing.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R63053(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
		If (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			GeneratePriceMods_PB7_R90687(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			GeneratePriceMods_PB7_R90688(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
	End Sub
	
#End Region 'Generated PriceMod Code
#End Region 'Non-PriceMod Code
	
End Class
