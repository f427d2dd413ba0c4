' Computes the price modifiers for one window of a two-panel slider from its configuration
' answers. Each block tests an answer string together with the visibility of its question. A
' matching block either writes a named amount into the window's PriceModContainer and logs it with
' AddPricingHistory, or hands the same five arguments to another GeneratePriceMods_PB7_R method.
' Amounts are fixed constants, width-based lookups in the current price book, or adjustments to
' values already in the container. The order of the blocks matters: "=" entries overwrite a name,
' "+" entries add to it, and "x" entries scale it, so each adjustment must run after the block
' that sets its base.
Imports System.Web
Imports WeltaRia.Data
Imports WeltaRia.Interface
Imports ZALDETIA.WebFrameworkInterface

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

	''' <summary>
	''' Every block below tests the answer text and also calls IsVisible on the question, so an
	''' answer left on a hidden question adds no charge.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R62917(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim oPM As ScriptPriceMod
		Dim dMultiplier As Single
		Dim iPriceModType As Integer
		Dim dMPLineCost As Single
		Dim dUnitPrice As Single
		Dim dValue As Single
		Dim bApplyMulWhenEvaluatingExpression As Boolean
		Dim bSkipAddingPriceMultiplierPricingHistoryRecord As Boolean = False

		Dim iUnitTypeLen As Integer


		' The answer is compared to the whole option text exactly, so any change to the option
		' wording in the configurator needs the same change here.
		If winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" AndAlso IsVisible(winProps.Q2_Frame_CompleteDoor) Then

			'1	Half Door	61.000000	+


			'PriceMod Half Door
			dValue = 0
			' The amount is built by resetting to zero and then adding, which gives 61 here.
			' dUnitPrice then logs the same figure as dValue because no quantity or multiplier is
			' applied.
			dValue += 61.000000
			dUnitPrice = dValue
			' SetPriceModValue stores the amount under its display name, replacing any earlier
			' value of that name in the container.
			winPMC.SetPriceModValue("Half Door", dValue)
			' The history entry passes the unit index as Single, -1 for the sub-unit and quantity
			' fields it does not use, "=" to mark an assignment, and a fixed rule number that ties
			' the entry to this block.
			Me.AddPricingHistory("Half Door", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 70967, dUnitPrice, False)

		End If

		' Six glazing answers share one helper. The single "Thermo Exterior & Interior" answer
		' below has its own helper, and since the question holds one answer, at most one of the
		' two runs.
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse
		   (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse
		   (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse
		   (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse
		   (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse
		   (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' The helper receives the same window, set, grille and container objects, so anything
			' it writes lands in the same winPMC that later blocks read.
			Call GeneratePriceMods_PB7_R64489(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then

			Call GeneratePriceMods_PB7_R62936(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' AndAlso binds tighter than OrElse, so this is two complete pairs: brown outside with
		' white inside, or cream outside with brown inside.
		If winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer = "White #141" AndAlso IsVisible(winProps.Q8_BaseColor_InteriorAluminumBaseColor) OrElse
		   winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q8_BaseColor_InteriorAluminumBaseColor) Then

			'PriceMod Color Options
			dValue = winPMC.ContainingUnit.Width
			' The unit width is looked up in the named dimension table for the price book in
			' m_iPriceBookID. The table's result, not the raw width, becomes the charge.
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Color Option Brown and White", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Color Options", dValue)
			Me.AddPricingHistory("Color Options", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63516, dUnitPrice, False)

		End If

		' Both lines of this test ask for brown inside and out, so the block can never overlap the
		' mixed-colour block above, even though both write "Color Options".
		If winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q8_BaseColor_InteriorAluminumBaseColor) OrElse
		   winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q8_BaseColor_InteriorAluminumBaseColor) Then

			'PriceMod Color Options
			dValue = winPMC.ContainingUnit.Width
			' The all-brown colour option uses its own table, keyed on the same unit width as the
			' mixed-colour lookup.
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Color Option Commercial Brown", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Color Options", dValue)
			Me.AddPricingHistory("Color Options", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63517, dUnitPrice, False)

		End If

		' Product types 24 and 25 share one helper, and type 26 gets a separate one. The checks
		' compare iPType and ignore the answers.
		If winProps.iPType = 24 OrElse winProps.iPType = 25 Then

			Call GeneratePriceMods_PB7_R66190(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If winProps.iPType = 26 Then

			Call GeneratePriceMods_PB7_R66188(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Exterior V-groove glass is priced from two tables chosen by product type. Type 26 uses
		' the "Quad" table on the next block, and every other type uses this one.
		If winProps.iPType <> 26 AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then

			'PriceMod V-Groove Glass
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("V-Groove Glass", dValue)
			Me.AddPricingHistory("V-Groove Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63519, dUnitPrice, False)

		End If

		' Same exterior V-groove charge as above, drawn from the "Quad" table for type 26.
		If winProps.iPType = 26 AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then

			'PriceMod V-Groove Glass
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove Quad", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("V-Groove Glass", dValue)
			Me.AddPricingHistory("V-Groove Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 66191, dUnitPrice, False)

		End If

		' Interior V-groove glass adds to whatever "V-Groove Glass" holds, so it must stay after
		' the exterior blocks. For example, exterior 80 plus interior 80 stores 160.
		If winProps.iPType <> 26 AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then

			'PriceMod V-Groove Glass Add
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			' dUnitPrice is captured before the addition, so the history shows the interior side's
			' own amount while the stored value is the running total.
			dValue += winPMC.GetPriceModValue("V-Groove Glass")
			winPMC.SetPriceModValue("V-Groove Glass", dValue)
			' The "+" operator marks this entry as added on top of the earlier one rather than
			' replacing it.
			Me.AddPricingHistory("V-Groove Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "+", 63524, dUnitPrice, False)

		End If

		If winProps.iPType = 26 AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then

			'PriceMod V-Groove Glass Add
			dValue = winPMC.ContainingUnit.Width
			' For type 26, the interior side is priced from the same "Quad" table as its exterior
			' side.
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove Quad", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			dValue += winPMC.GetPriceModValue("V-Groove Glass")
			winPMC.SetPriceModValue("V-Groove Glass", dValue)
			Me.AddPricingHistory("V-Groove Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "+", 66192, dUnitPrice, False)

		End If

		' Plain grey and grey Low-E/Argon both count as grey. Grey and bronze share one price
		' table, looked up by glass width rather than unit width.
		If winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) OrElse
		   winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "Grey, Low-E/Argon" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then

			'PriceMod Grey Glass
			'Added GlassWidthCalculated to multiply by factor of 1/2
			dValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, 2, 1, 0.01, 1, 0.01, "GlassWidthCalculated") 'makes it a half window; the widths for glass on double sliders are half the calculated glass width
			' The lookup key here is the computed glass width from the line above, not
			' ContainingUnit.Width as in the other table lookups.
			dValue = DataAccess.LookupPricingDim("2023 2P2 Glass Option GreyBronze", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Grey Glass", dValue)
			Me.AddPricingHistory("Grey Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63521, dUnitPrice, False)

		End If

		' Bronze on the exterior is stored under its own name, so choosing bronze outside and grey
		' inside produces two separate entries.
		If winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) OrElse
		   winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "Bronze, Low-E/Argon" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then

			'PriceMod Bronze Glass
			'Added GlassWidthCalculated to multiply by factor of 1/2
			dValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, 2, 1, 0.01, 1, 0.01, "GlassWidthCalculated") 'makes it a half window; the widths for glass on double sliders are half the calculated glass width
			dValue = DataAccess.LookupPricingDim("2023 2P2 Glass Option GreyBronze", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Bronze Glass", dValue)
			Me.AddPricingHistory("Bronze Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 90643, dUnitPrice, False)

		End If

		' Interior bronze adds onto "Bronze Glass". If the exterior was bronze too, the stored
		' value is the sum of both sides' lookups.
		If winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) OrElse
		   winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "Bronze, Low-E/Argon" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then

			'PriceMod Bronze Glass Add
			'Added GlassWidthCalculated to multiply by factor of 1/2
			dValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, 2, 1, 0.01, 1, 0.01, "GlassWidthCalculated") 'makes it a half window; the widths for glass on double sliders are half the calculated glass width
			dValue = DataAccess.LookupPricingDim("2023 2P2 Glass Option GreyBronze", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			' This reads the value the exterior bronze block wrote, so these add blocks must stay
			' below the blocks that first set each colour.
			dValue += winPMC.GetPriceModValue("Bronze Glass")
			winPMC.SetPriceModValue("Bronze Glass", dValue)
			Me.AddPricingHistory("Bronze Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "+", 63523, dUnitPrice, False)

		End If

		' Interior grey adds onto "Grey Glass" in the same way, independent of the interior bronze
		' block above.
		If winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) OrElse
		   winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "Grey, Low-E/Argon" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then

			'PriceMod Grey Glass Add
			'Added GlassWidthCalculated to multiply by factor of 1/2
			dValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, 2, 1, 0.01, 1, 0.01, "GlassWidthCalculated") 'makes it a half window; the widths for glass on double sliders are half the calculated glass width
			dValue = DataAccess.LookupPricingDim("2023 2P2 Glass Option GreyBronze", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			dValue += winPMC.GetPriceModValue("Grey Glass")
			winPMC.SetPriceModValue("Grey Glass", dValue)
			Me.AddPricingHistory("Grey Glass", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "+", 90644, dUnitPrice, False)

		End If

		' Each product type 24, 25 and 26 has its own helper at this point, after the glass
		' charges. Types 24 and 25 also reached the shared helper called earlier.
		If winProps.iPType = 24 Then

			Call GeneratePriceMods_PB7_R90640(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If winProps.iPType = 25 Then

			Call GeneratePriceMods_PB7_R66198(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If winProps.iPType = 26 Then

			Call GeneratePriceMods_PB7_R66197(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Both sill extension answers, loose or not, are priced from the same width table.
		If winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" AndAlso IsVisible(winProps.Q11_Frame_AnodizedSillExtension) OrElse
		   winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" AndAlso IsVisible(winProps.Q11_Frame_AnodizedSillExtension) Then

			'PriceMod Sill Extension
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Clear Anodized Sill Extension", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Sill Extension", dValue)
			Me.AddPricingHistory("Sill Extension", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63529, dUnitPrice, False)

		End If

		' Three PVC brickmould answers share one table. The capped-wood answers below use other
		' tables, and since the question holds one answer, only one "Brickmould" value is set.
		If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) OrElse
		   winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) OrElse
		   winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) Then

			'PriceMod Brickmould
			dValue = winPMC.ContainingUnit.Width
			' The result stored here is the base that the brown surcharge block further down
			' multiplies.
			dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould REG, NF or J", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Brickmould", dValue)
			Me.AddPricingHistory("Brickmould", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63530, dUnitPrice, False)

		End If

		If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) OrElse
		   winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) Then

			'PriceMod Brickmould
			dValue = winPMC.ContainingUnit.Width
			' Capped wood brickmould with a 1 1/4" or 1 1/2" sill uses a separate width table.
			dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould WOOD CAPPED", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Brickmould", dValue)
			Me.AddPricingHistory("Brickmould", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63532, dUnitPrice, False)

		End If

		' The 2" capped and contour brickmould answers share the 2-inch table.
		If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) OrElse
		   winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Contour PVC Capped Wood Brickmould 2""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) Then

			'PriceMod Brickmould
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould WOOD CAPPED 2inch", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Brickmould", dValue)
			Me.AddPricingHistory("Brickmould", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 65135, dUnitPrice, False)

		End If

		' Exterior aluminium capping is priced by exterior colour. Brown and cream each have a
		' table, and any other colour adds no capping charge here.
		If winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) AndAlso
		   winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial) Then

			'PriceMod Exterior Capping
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Ext Aluminium Brown", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Exterior Capping", dValue)
			Me.AddPricingHistory("Exterior Capping", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63533, dUnitPrice, False)

		End If

		' Same capping charge for cream, with the two conditions checked in the reverse order; the
		' result does not depend on that order.
		If winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial) AndAlso
		   winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) Then

			'PriceMod Exterior Capping
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2plus2 Ext Aluminium White", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Exterior Capping", dValue)
			Me.AddPricingHistory("Exterior Capping", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63534, dUnitPrice, False)

		End If

		' Jamb extensions are priced by helpers: 8 1/2" and 9 1/2" share one, and 10" and 10 1/4"
		' share another.
		If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) OrElse
		   winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then

			Call GeneratePriceMods_PB7_R63053(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) OrElse
		   winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) Then

			Call GeneratePriceMods_PB7_R65134(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' A custom interior jamb width from 0.5 to 2 inclusive goes to one helper. Above 2 and up
		' to 12 goes to the next, so 2 takes this path and 2.01 takes the next. Below 0.5 or above
		' 12, neither runs.
		If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then

			Call GeneratePriceMods_PB7_R63054(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' The lower bound is strict so a width of exactly 2 is never priced by both helpers.
		If winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then

			Call GeneratePriceMods_PB7_R63055(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Interior J trim is priced by side count from two width tables. The options are matched
		' exactly as written, "3 sides" and "4 Sides".
		If winProps.QV18_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34) Then

			'PriceMod Interior PVC J Trim
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Int J 3 Sides", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Interior PVC J Trim", dValue)
			Me.AddPricingHistory("Interior PVC J Trim", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63545, dUnitPrice, False)

		End If

		If winProps.QV18_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34) Then

			'PriceMod Interior PVC J Trim
			dValue = winPMC.ContainingUnit.Width
			dValue = DataAccess.LookupPricingDim("Slider 2Plus2 Int J 4 Sides", "0", dValue, 0, , m_iPriceBookID)
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Interior PVC J Trim", dValue)
			Me.AddPricingHistory("Interior PVC J Trim", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63546, dUnitPrice, False)

		End If

		' A brown exterior scales the brickmould already stored by 1.35, so this block must follow
		' all the brickmould lookups. Wood, none, unanswered and the 2" capped answers are
		' excluded, so those keep their base price.
		If winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) AndAlso
		   winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) AndAlso
		   winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) AndAlso
		   winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 2""" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) AndAlso
		   winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) Then

			'PriceMod Brickmould
			dValue = 0
			dValue += 1.35
			dUnitPrice = dValue
			' The factor is multiplied by the earlier value, so a stored 100 becomes 135.
			' dUnitPrice keeps 1.35 for the history entry.
			dValue = dValue * winPMC.GetPriceModValue("Brickmould")
			winPMC.SetPriceModValue("Brickmould", dValue)
			' "x" marks the entry as a multiplier, and the logged unit price is the factor rather
			' than an amount.
			Me.AddPricingHistory("Brickmould", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "x", 65140, dUnitPrice, False)

		End If

		' Brown interior PVC capping scales "Interior Frame Extension" by 1.35. This method never
		' sets that value itself, so the factor applies to whatever the container already holds.
		If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) AndAlso
		   winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q8_BaseColor_InteriorAluminumBaseColor) Then

			'PriceMod Interior Frame Extension
			dValue = 0
			dValue += 1.35
			dUnitPrice = dValue
			dValue = dValue * winPMC.GetPriceModValue("Interior Frame Extension")
			winPMC.SetPriceModValue("Interior Frame Extension", dValue)
			Me.AddPricingHistory("Interior Frame Extension", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "x", 65141, dUnitPrice, False)

		End If

		' Keylock and keyed-alike are flat amounts, 402 and 135, each stored under its own name
		' regardless of size.
		If winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption) Then

			'PriceMod Keylock
			dValue = 0
			dValue += 402.000000
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Keylock", dValue)
			Me.AddPricingHistory("Keylock", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 63547, dUnitPrice, False)

		End If

		If winProps.QV21_Hardware_KeyedAlikeAnswer = "Keyed Alike" AndAlso IsVisible(winProps.Q21_Hardware_KeyedAlike) Then

			'PriceMod Keyed Alike Price
			dValue = 0
			dValue += 135.000000
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Keyed Alike Price", dValue)
			Me.AddPricingHistory("Keyed Alike Price", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 66123, dUnitPrice, False)

		End If

		' When no screen is chosen, a negative "Screen" amount lowers the price. The check uses
		' iBasePType rather than iPType: type 24 gets -145.
		If winProps.iBasePType = 24 AndAlso winProps.QV23_Screen_ScreenOptionAnswer = "None" AndAlso IsVisible(winProps.Q23_Screen_ScreenOption) Then

			'PriceMod Screen
			dValue = 0
			dValue += -145.000000
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Screen", dValue)
			Me.AddPricingHistory("Screen", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 81928, dUnitPrice, False)

		End If

		' Base types 25 and 26 with no screen share the larger credit of -289. Since a window has
		' one base type, at most one of the two screen blocks runs.
		If winProps.iBasePType = 25 AndAlso winProps.QV23_Screen_ScreenOptionAnswer = "None" AndAlso IsVisible(winProps.Q23_Screen_ScreenOption) OrElse
		   winProps.iBasePType = 26 AndAlso winProps.QV23_Screen_ScreenOptionAnswer = "None" AndAlso IsVisible(winProps.Q23_Screen_ScreenOption) Then

			'PriceMod Screen
			dValue = 0
			dValue += -289.000000
			dUnitPrice = dValue
			winPMC.SetPriceModValue("Screen", dValue)
			Me.AddPricingHistory("Screen", dValue, CSng(iUnit), (-1), CType(-1, SubUnitTypes), CSng(-1), "=", 81927, dUnitPrice, False)

		End If

	End Sub

End Class
