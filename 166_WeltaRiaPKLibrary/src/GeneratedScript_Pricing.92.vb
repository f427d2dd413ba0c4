' Computes glass-option price modifiers for one window unit, writing each result into the shared
' PriceModContainer and logging every step through AddPricingHistory. Two routines handle the
' Triple and Quad table families: each reads the exterior and interior glass answers, looks up a
' width-based price, sets it from the exterior panel and adds the interior panel on top. Later
' steps can overwrite earlier ones, so the order of the blocks decides the final value. A third
' routine seeds the LowE-Plus modifiers, dispatches to product-type routines for garden bay units,
' then doubles and zeroes those modifiers according to the panel answers and a cached stock-size
' condition. Control runs top to bottom through labelled GoTo jumps that stand in for If/Else
' blocks.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.Data
Imports System.IntPtr

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	
#Region " Local Functions "
	
	''' <summary>
	''' Prices the Low-E Argon, V-Groove, bronze and grey glass modifiers from the Triple lookup
	''' tables, in a fixed order where a later block may overwrite or add to an earlier one.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65923(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		'Select Case   ==  Low-E
		Dim fRetPrice65922, fRetRef65922 As Single
		' Guard: proceeds only when the exterior answer is non-empty, contains "Low-E" in any
		' letter case, and its question is visible; otherwise the whole Select is skipped and the
		' modifier keeps whatever value it already had.
		If Not (Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then GoTo Raven12037_NextCase
		Select Case winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer
			' Exact answers priced by other blocks are excluded here, so "V-Groove, Low-E/Argon"
			' passes the substring guard but is priced by the V-Groove block below instead.
			Case "V-Groove, Low-E/Argon" : GoTo Raven12037_NextCase
			Case "LowE-PLUS" : GoTo Raven12037_NextCase
		
			Case Else
				' The unit width is the key into the named table, and the same variable is reused
				' to hold the looked-up price.
				fRetPrice65922 = winPMC.ContainingUnit.Width
				fRetPrice65922 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Triple", "0", fRetPrice65922, 0, 0, m_iPriceBookID)
				' The reference copy keeps this step's own amount, so the history entry can show
				' it next to the resulting total.
				fRetRef65922 = fRetPrice65922
				' The exterior step uses "=", replacing any earlier value of this modifier, which
				' makes it the starting point for the interior step below.
				winPMC.SetPriceModValue("Low E Argon Glass", fRetPrice65922)
				' The history records the operator, the rule number and the reference amount
				' alongside the stored total for this unit.
				AddPricingHistory("Low E Argon Glass", fRetPrice65922, iUnit, -1, -1, -1, "=", 65922, fRetRef65922)
		End Select
Raven12037_NextCase:
		'Select Case   ==  Low-E
		Dim fRetPrice65924, fRetRef65924 As Single
		' Same guard as the exterior case, applied to the interior answer and its own question
		' visibility.
		If Not (Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then GoTo Raven12038_NextCase
		Select Case winProps.QV10_Glass_InteriorPanelGlassTypeAnswer
			Case "V-Groove, Low-E/Argon" : GoTo Raven12038_NextCase
			Case "LowE-PLUS" : GoTo Raven12038_NextCase
		
			Case Else
				fRetPrice65924 = winPMC.ContainingUnit.Width
				fRetPrice65924 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Triple", "0", fRetPrice65924, 0, 0, m_iPriceBookID)
				fRetRef65924 = fRetPrice65924
				' Adds onto whatever the container holds under this name; if both panels qualify
				' and the lookup returns 12, the exterior step stores 12 and this step stores 24,
				' while the history records 12 as the reference.
				fRetPrice65924 += winPMC.GetPriceModValue("Low E Argon Glass")
				winPMC.SetPriceModValue("Low E Argon Glass", fRetPrice65924)
				AddPricingHistory("Low E Argon Glass", fRetPrice65924, iUnit, -1, -1, -1, "+", 65924, fRetRef65924)
		End Select
Raven12038_NextCase:
		'If 
		If Not ( winProps.DV5_FrameWidthValue >= 138.375 AndAlso  IsVisible( winProps.D5_FrameWidthFree )) Then GoTo Raven12039_False
		GoTo Raven12039_True
Raven12039_False:
		'Else If 
		If Not ( winProps.DV24_FrameHeightValue >= 95.1875 AndAlso  IsVisible( winProps.D24_FrameHeightFree )) Then GoTo Raven12039_Else
Raven12039_True:
		Dim fRetPrice79782, fRetRef79782 As Single
		fRetPrice79782 = 0
		fRetRef79782 = fRetPrice79782
		' Setting 0 after both Low-E steps discards the amount they stored on oversize units;
		' moving this block above them would let their prices stand.
		winPMC.SetPriceModValue("Low E Argon Glass", fRetPrice79782)
		AddPricingHistory("Low E Argon Glass", fRetPrice79782, iUnit, -1, -1, -1, "=", 79782, fRetRef79782)

' Both the zeroing path and a failed height test land here; the jump to End only closes the If.
Raven12039_Else:
		GoTo Raven12039_End
Raven12039_End:

		'If 
		If Not ( winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso  IsVisible( winProps.Q9_Glass_ExteriorPanelGlassType )) Then GoTo Raven12041_Else
Raven12041_True:
		Dim fRetPrice81838, fRetRef81838 As Single
		fRetPrice81838 = winPMC.ContainingUnit.Width
		' Same width-keyed lookup, on the VGroove Triple table.
		fRetPrice81838 = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove Triple", "0", fRetPrice81838, 0, 0, m_iPriceBookID)
		fRetRef81838 = fRetPrice81838
		winPMC.SetPriceModValue("V-Groove Glass", fRetPrice81838)
		AddPricingHistory("V-Groove Glass", fRetPrice81838, iUnit, -1, -1, -1, "=", 81838, fRetRef81838)

Raven12041_Else:
		GoTo Raven12041_End
Raven12041_End:

		'If 
		If Not ( winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso  IsVisible( winProps.Q10_Glass_InteriorPanelGlassType )) Then GoTo Raven12042_Else
Raven12042_True:
		Dim fRetPrice81837, fRetRef81837 As Single
		fRetPrice81837 = winPMC.ContainingUnit.Width
		fRetPrice81837 = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove Triple", "0", fRetPrice81837, 0, 0, m_iPriceBookID)
		fRetRef81837 = fRetPrice81837
		' The interior step adds on top of the exterior amount, so a match on both panels doubles
		' the lookup.
		fRetPrice81837 += winPMC.GetPriceModValue("V-Groove Glass")
		winPMC.SetPriceModValue("V-Groove Glass", fRetPrice81837)
		AddPricingHistory("V-Groove Glass", fRetPrice81837, iUnit, -1, -1, -1, "+", 81837, fRetRef81837)

Raven12042_Else:
		GoTo Raven12042_End
Raven12042_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then GoTo Raven12043_Else
Raven12043_True:
		Dim fRetPrice81842, fRetRef81842 As Single
		fRetPrice81842 = winPMC.ContainingUnit.Width
		fRetPrice81842 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Triple", "0", fRetPrice81842, 0, 0, m_iPriceBookID)
		fRetRef81842 = fRetPrice81842
		' Exterior sets the Bronze modifier, replacing any earlier value, before the interior
		' block may add to it.
		winPMC.SetPriceModValue("Bronze Glass", fRetPrice81842)
		AddPricingHistory("Bronze Glass", fRetPrice81842, iUnit, -1, -1, -1, "=", 81842, fRetRef81842)

Raven12043_Else:
		GoTo Raven12043_End
Raven12043_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then GoTo Raven12044_Else
Raven12044_True:
		Dim fRetPrice81841, fRetRef81841 As Single
		fRetPrice81841 = winPMC.ContainingUnit.Width
		fRetPrice81841 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Triple", "0", fRetPrice81841, 0, 0, m_iPriceBookID)
		fRetRef81841 = fRetPrice81841
		' Interior adds to the current Bronze value, giving twice the lookup when both panels
		' mention bronze.
		fRetPrice81841 += winPMC.GetPriceModValue("Bronze Glass")
		winPMC.SetPriceModValue("Bronze Glass", fRetPrice81841)
		AddPricingHistory("Bronze Glass", fRetPrice81841, iUnit, -1, -1, -1, "+", 81841, fRetRef81841)

Raven12044_Else:
		GoTo Raven12044_End
Raven12044_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then GoTo Raven12045_Else
Raven12045_True:
		Dim fRetPrice81846, fRetRef81846 As Single
		fRetPrice81846 = winPMC.ContainingUnit.Width
		fRetPrice81846 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Triple", "0", fRetPrice81846, 0, 0, m_iPriceBookID)
		fRetRef81846 = fRetPrice81846
		winPMC.SetPriceModValue("Grey Glass", fRetPrice81846)
		AddPricingHistory("Grey Glass", fRetPrice81846, iUnit, -1, -1, -1, "=", 81846, fRetRef81846)

Raven12045_Else:
		GoTo Raven12045_End
Raven12045_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then GoTo Raven12046_Else
Raven12046_True:
		Dim fRetPrice81845, fRetRef81845 As Single
		fRetPrice81845 = winPMC.ContainingUnit.Width
		fRetPrice81845 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Triple", "0", fRetPrice81845, 0, 0, m_iPriceBookID)
		fRetRef81845 = fRetPrice81845
		' Interior grey amount is added to the exterior one, or to whatever the Grey modifier
		' already held.
		fRetPrice81845 += winPMC.GetPriceModValue("Grey Glass")
		winPMC.SetPriceModValue("Grey Glass", fRetPrice81845)
		AddPricingHistory("Grey Glass", fRetPrice81845, iUnit, -1, -1, -1, "+", 81845, fRetRef81845)

Raven12046_Else:
		GoTo Raven12046_End
Raven12046_End:


	End Sub

	''' <summary>
	''' Same sequence as the Triple routine but against the Quad tables; its size override tests
	''' only frame height.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65926(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		'Select Case   ==  Low-E
		Dim fRetPrice65925, fRetRef65925 As Single
		' Same Low-E guard and exclusions as the Triple routine, with the lookup going to the LowE
		' Argon Quad table.
		If Not (Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then GoTo Raven12108_NextCase
		Select Case winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer
			Case "V-Groove, Low-E/Argon" : GoTo Raven12108_NextCase
			Case "LowE-PLUS" : GoTo Raven12108_NextCase
		
			Case Else
				fRetPrice65925 = winPMC.ContainingUnit.Width
				fRetPrice65925 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Quad", "0", fRetPrice65925, 0, 0, m_iPriceBookID)
				fRetRef65925 = fRetPrice65925
				winPMC.SetPriceModValue("Low E Argon Glass", fRetPrice65925)
				AddPricingHistory("Low E Argon Glass", fRetPrice65925, iUnit, -1, -1, -1, "=", 65925, fRetRef65925)
		End Select
Raven12108_NextCase:
		'Select Case   ==  Low-E
		Dim fRetPrice65921, fRetRef65921 As Single
		If Not (Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then GoTo Raven12109_NextCase
		Select Case winProps.QV10_Glass_InteriorPanelGlassTypeAnswer
			Case "V-Groove, Low-E/Argon" : GoTo Raven12109_NextCase
			Case "LowE-PLUS" : GoTo Raven12109_NextCase
		
			Case Else
				fRetPrice65921 = winPMC.ContainingUnit.Width
				fRetPrice65921 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Quad", "0", fRetPrice65921, 0, 0, m_iPriceBookID)
				fRetRef65921 = fRetPrice65921
				' Accumulates onto the exterior amount, so both panels qualifying doubles the Quad
				' lookup.
				fRetPrice65921 += winPMC.GetPriceModValue("Low E Argon Glass")
				winPMC.SetPriceModValue("Low E Argon Glass", fRetPrice65921)
				AddPricingHistory("Low E Argon Glass", fRetPrice65921, iUnit, -1, -1, -1, "+", 65921, fRetRef65921)
		End Select
Raven12109_NextCase:
		'If 
		If Not ( winProps.DV24_FrameHeightValue >= 95.1875 AndAlso  IsVisible( winProps.D24_FrameHeightFree )) Then GoTo Raven12110_Else
Raven12110_True:
		Dim fRetPrice79783, fRetRef79783 As Single
		fRetPrice79783 = 0
		fRetRef79783 = fRetPrice79783
		winPMC.SetPriceModValue("Low E Argon Glass", fRetPrice79783)
		AddPricingHistory("Low E Argon Glass", fRetPrice79783, iUnit, -1, -1, -1, "=", 79783, fRetRef79783)

Raven12110_Else:
		GoTo Raven12110_End
Raven12110_End:

		'If 
		If Not ( winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso  IsVisible( winProps.Q9_Glass_ExteriorPanelGlassType )) Then GoTo Raven12112_Else
Raven12112_True:
		Dim fRetPrice81840, fRetRef81840 As Single
		fRetPrice81840 = winPMC.ContainingUnit.Width
		' Width-keyed lookup on the VGroove Quad table, set by the exterior match and then added
		' to by the interior match.
		fRetPrice81840 = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove Quad", "0", fRetPrice81840, 0, 0, m_iPriceBookID)
		fRetRef81840 = fRetPrice81840
		winPMC.SetPriceModValue("V-Groove Glass", fRetPrice81840)
		AddPricingHistory("V-Groove Glass", fRetPrice81840, iUnit, -1, -1, -1, "=", 81840, fRetRef81840)

Raven12112_Else:
		GoTo Raven12112_End
Raven12112_End:

		'If 
		If Not ( winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso  IsVisible( winProps.Q10_Glass_InteriorPanelGlassType )) Then GoTo Raven12113_Else
Raven12113_True:
		Dim fRetPrice81839, fRetRef81839 As Single
		fRetPrice81839 = winPMC.ContainingUnit.Width
		fRetPrice81839 = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove Quad", "0", fRetPrice81839, 0, 0, m_iPriceBookID)
		fRetRef81839 = fRetPrice81839
		fRetPrice81839 += winPMC.GetPriceModValue("V-Groove Glass")
		winPMC.SetPriceModValue("V-Groove Glass", fRetPrice81839)
		AddPricingHistory("V-Groove Glass", fRetPrice81839, iUnit, -1, -1, -1, "+", 81839, fRetRef81839)

Raven12113_Else:
		GoTo Raven12113_End
Raven12113_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then GoTo Raven12114_Else
Raven12114_True:
		Dim fRetPrice81844, fRetRef81844 As Single
		fRetPrice81844 = winPMC.ContainingUnit.Width
		' Bronze and grey both draw from the Bronze Or Grey Quad table, each into its own
		' modifier.
		fRetPrice81844 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Quad", "0", fRetPrice81844, 0, 0, m_iPriceBookID)
		fRetRef81844 = fRetPrice81844
		winPMC.SetPriceModValue("Bronze Glass", fRetPrice81844)
		AddPricingHistory("Bronze Glass", fRetPrice81844, iUnit, -1, -1, -1, "=", 81844, fRetRef81844)

Raven12114_Else:
		GoTo Raven12114_End
Raven12114_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then GoTo Raven12115_Else
Raven12115_True:
		Dim fRetPrice81843, fRetRef81843 As Single
		fRetPrice81843 = winPMC.ContainingUnit.Width
		fRetPrice81843 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Quad", "0", fRetPrice81843, 0, 0, m_iPriceBookID)
		fRetRef81843 = fRetPrice81843
		fRetPrice81843 += winPMC.GetPriceModValue("Bronze Glass")
		winPMC.SetPriceModValue("Bronze Glass", fRetPrice81843)
		AddPricingHistory("Bronze Glass", fRetPrice81843, iUnit, -1, -1, -1, "+", 81843, fRetRef81843)

Raven12115_Else:
		GoTo Raven12115_End
Raven12115_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) Then GoTo Raven12116_Else
Raven12116_True:
		Dim fRetPrice81848, fRetRef81848 As Single
		fRetPrice81848 = winPMC.ContainingUnit.Width
		fRetPrice81848 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Quad", "0", fRetPrice81848, 0, 0, m_iPriceBookID)
		fRetRef81848 = fRetPrice81848
		winPMC.SetPriceModValue("Grey Glass", fRetPrice81848)
		AddPricingHistory("Grey Glass", fRetPrice81848, iUnit, -1, -1, -1, "=", 81848, fRetRef81848)

Raven12116_Else:
		GoTo Raven12116_End
Raven12116_End:

		'If 
		If Not ( Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then GoTo Raven12117_Else
Raven12117_True:
		Dim fRetPrice81847, fRetRef81847 As Single
		fRetPrice81847 = winPMC.ContainingUnit.Width
		fRetPrice81847 = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey Quad", "0", fRetPrice81847, 0, 0, m_iPriceBookID)
		fRetRef81847 = fRetPrice81847
		fRetPrice81847 += winPMC.GetPriceModValue("Grey Glass")
		winPMC.SetPriceModValue("Grey Glass", fRetPrice81847)
		AddPricingHistory("Grey Glass", fRetPrice81847, iUnit, -1, -1, -1, "+", 81847, fRetRef81847)

Raven12117_Else:
		GoTo Raven12117_End
Raven12117_End:


	End Sub

	''' <summary>
	''' Seeds the two LowE-Plus modifiers, runs product-specific routines for three garden bay
	''' types, then scales and clears those modifiers.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R85936(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		'If TRUE
		If Not ( True ) Then GoTo Raven12247_Else
Raven12247_True:
		Dim fRetPrice85937, fRetRef85937 As Single
		fRetPrice85937 = 0
		fRetPrice85937 += 999998
		fRetRef85937 = fRetPrice85937
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRetPrice85937)
		AddPricingHistory("LowE-Plus Glass - Non-Stock", fRetPrice85937, iUnit, -1, -1, -1, "=", 85937, fRetRef85937)
		' The Stock modifier is seeded the same way, so both begin equal before the stock-size
		' test below.
		Dim fRetPrice85934, fRetRef85934 As Single
		fRetPrice85934 = 0
		fRetPrice85934 += 999998
		fRetRef85934 = fRetPrice85934
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRetPrice85934)
		AddPricingHistory("LowE-Plus Glass - Stock", fRetPrice85934, iUnit, -1, -1, -1, "=", 85934, fRetRef85934)

Raven12247_Else:
		GoTo Raven12247_End
Raven12247_End:

		'If 
		If Not ( winProps.iBasePType = ProductTypes.PTEndVentGardenBay ) Then GoTo Raven12248_Else
Raven12248_True:
		GeneratePriceMods_PB7_R85938(wsProps, winProps, gaProps, winPMC, iUnit)

Raven12248_Else:
		GoTo Raven12248_End
Raven12248_End:

		'If 
		If Not ( winProps.iBasePType = ProductTypes.PTSideVentGardenBay ) Then GoTo Raven12249_Else
Raven12249_True:
		GeneratePriceMods_PB7_R85959(wsProps, winProps, gaProps, winPMC, iUnit)

Raven12249_Else:
		GoTo Raven12249_End
Raven12249_End:

		'If 
		If Not ( winProps.iBasePType = ProductTypes.PTEndVentGardenBayDBW ) Then GoTo Raven12250_Else
Raven12250_True:
		GeneratePriceMods_PB7_R85980(wsProps, winProps, gaProps, winPMC, iUnit)

Raven12250_Else:
		GoTo Raven12250_End
Raven12250_End:

		'If 
		If Not ( 	winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso 	 IsVisible( winProps.Q9_Glass_ExteriorPanelGlassType )) Then GoTo Raven12251_Else
		If Not ( 	winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso 	 IsVisible( winProps.Q10_Glass_InteriorPanelGlassType )) Then GoTo Raven12251_Else
Raven12251_True:
		Dim fRetPrice85994, fRetRef85994 As Single
		fRetPrice85994 = 0
		' The factor 2 is kept as the reference before multiplying, so the history shows the
		' multiplier with operator "x".
		fRetPrice85994 += 2
		fRetRef85994 = fRetPrice85994
		' Multiplies the current value: from the seeded 999998, if the product routine left it
		' unchanged, the result is 1999996.
		fRetPrice85994 *= winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRetPrice85994)
		AddPricingHistory("LowE-Plus Glass - Non-Stock", fRetPrice85994, iUnit, -1, -1, -1, "x", 85994, fRetRef85994)
		Dim fRetPrice85995, fRetRef85995 As Single
		fRetPrice85995 = 0
		fRetPrice85995 += 2
		fRetRef85995 = fRetPrice85995
		' The Stock modifier is doubled under the same condition, keeping the pair in step.
		fRetPrice85995 *= winPMC.GetPriceModValue("LowE-Plus Glass - Stock")
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRetPrice85995)
		AddPricingHistory("LowE-Plus Glass - Stock", fRetPrice85995, iUnit, -1, -1, -1, "x", 85995, fRetRef85995)

Raven12251_Else:
		GoTo Raven12251_End
Raven12251_End:

		'If TRUE
		If Not ( True ) Then GoTo Raven12252_Else
Raven12252_True:
		Dim fRetPrice85991, fRetRef85991 As Single
		fRetPrice85991 = 0
		fRetPrice85991 += 2
		fRetRef85991 = fRetPrice85991
		fRetPrice85991 *= winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRetPrice85991)
		AddPricingHistory("LowE-Plus Glass - Non-Stock", fRetPrice85991, iUnit, -1, -1, -1, "x", 85991, fRetRef85991)

Raven12252_Else:
		GoTo Raven12252_End
Raven12252_End:

		'If 
		If winProps.CFNotSet_IsIGLOOStockSize Then
			winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsIGLOOStockSize = False
		End If
		' A stock-size unit zeroes the Non-Stock modifier, discarding the doubling above.
		If Not ( winProps.CF_IsIGLOOStockSize ) Then GoTo Raven12253_Else
Raven12253_True:
		Dim fRetPrice85992, fRetRef85992 As Single
		fRetPrice85992 = 0
		fRetRef85992 = fRetPrice85992
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRetPrice85992)
		AddPricingHistory("LowE-Plus Glass - Non-Stock", fRetPrice85992, iUnit, -1, -1, -1, "=", 85992, fRetRef85992)

Raven12253_Else:
		GoTo Raven12253_End
Raven12253_End:

		'If 
		If winProps.CFNotSet_IsIGLOOStockSize Then
			winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsIGLOOStockSize = False
		End If
		' The opposite case: a non-stock-size unit zeroes the Stock modifier, so after these two
		' blocks at most one of the pair is nonzero.
		If Not ( Not winProps.CF_IsIGLOOStockSize ) Then GoTo Raven12254_Else
Raven12254_True:
		Dim fRetPrice85993, fRetRef85993 As Single
		fRetPrice85993 = 0
		fRetRef85993 = fRetPrice85993
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRetPrice85993)
		AddPricingHistory("LowE-Plus Glass - Stock", fRetPrice85993, iUnit, -1, -1, -1, "=", 85993, fRetRef85993)

Raven12254_Else:
		GoTo Raven12254_End
Raven12254_End:


	End Sub

#End Region
End Class
