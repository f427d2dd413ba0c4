' Sets window price modifiers for Base Price, Grille Price and Color Options on a
' PriceModContainer, and logs each amount it sets with AddPricingHistory. The amounts depend on
' the frame width, frame height, jamb depth answer, gaProps.iGAI and base color. R59650 and R59474
' both split on product type: in R59650, non-AstragalKS windows go to R60248, which prices by
' width band and, through R59651 or R59658 and their leaf subs, by height band, while AstragalKS
' doors go to R60011 with flat amounts. Every sub takes the same five arguments and passes them
' down unchanged; wsProps is only forwarded, never read. Each priced branch resets fBase, adds one
' literal, and writes that amount to both the container and the history.
Imports ZALDETIA.Foundation.Controls
Imports ZALDETIA.Lib.Script
Imports WeltaRia
Imports ZALDETIA.PK.Client.Script
Imports ZALDETIA.PK.DA.Script
Imports WeltaRia.ApplicationManager

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
#Region "GeneratePriceMods_PB4_R60033 (Pricing)"
	''' <summary>
	''' Picks a Base Price from four adjacent width bands: (0, 32.5625], (32.5625, 38.0625],
	''' (38.0625, 44.5625] and (44.5625, 50]. Each lower bound is strict and equals the previous
	''' upper bound, so at most one branch fires. For example, a width of 40 fails the first two
	''' tests and passes the third, giving 853. A width of 0 or less, a width above 50, or a width
	''' field for which IsVisible returns false makes no call, and this method leaves Base Price
	''' untouched.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R60033(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dRetailPrice As Single
		
		Dim fBase As Single
		
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 32.5625F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			' Resetting before adding keeps fBase equal to this branch's literal alone.
			' dRetailPrice copies it so the history records the same amount the container
			' receives.
			fBase = 0
			fBase = (fBase) + (616)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			' Every call in this code passes the same -1 arguments, "=" and False, and iUnit is
			' fixed per invocation. Entries from one window are therefore told apart only by
			' label, amount and the per-branch numeric identifier, such as 60032 here.
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60032, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 32.5625F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 38.0625F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (658)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60034, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 38.0625F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 44.5625F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (853)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60035, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 44.5625F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 50) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (958)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60036, dRetailPrice, False)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59650 (Pricing)"
	''' <summary>
	''' Routes by product type. The two tests are exact complements, so exactly one of R60248
	''' (width- and height-banded pricing) or R60011 (flat pricing) runs for each window.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59650(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.iPType <> ProductTypes.AstragalKS_PBSlidingPatioDoor) Then
			GeneratePriceMods_PB4_R60248(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If (winProps.iPType = ProductTypes.AstragalKS_PBSlidingPatioDoor) Then
			GeneratePriceMods_PB4_R60011(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R60248 (Pricing)"
	''' <summary>
	''' Sets Base Price by delegating on jamb depth, then sets Grille Price and Color Options itself
	''' from two width bands, (0, 70.375] and (70.375, 104.1875]. Each of the three steps writes its
	''' own label. The grille and color branches ignore frame height, so a frame taller than 81.1875
	''' still gets grille and color amounts even though the height-banded delegates set no Base
	''' Price for it.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R60248(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dRetailPrice As Single
		
		Dim fBase As Single
		
		' The answer is compared with literals that include the inch mark. An answer other than
		' these three gives no Base Price from this path, but the grille and color steps below
		' still run.
		If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			GeneratePriceMods_PB4_R59651(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			GeneratePriceMods_PB4_R59658(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Grille Price depends on both the width band and gaProps.iGAI: 3 gives 45 or 68, and 4
		' gives 65 or 98, for the narrow or wide band. Any other iGAI sets no grille amount. For
		' example, a width of 80 with iGAI 4 fails the narrow test and passes the wide one, giving
		' 98.
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (gaProps.iGAI = 3) Then
			fBase = 0
			fBase = (fBase) + (45)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Grille Price", fBase)
			AddPricingHistory("Grille Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59664, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (gaProps.iGAI = 3) Then
			fBase = 0
			fBase = (fBase) + (68)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Grille Price", fBase)
			AddPricingHistory("Grille Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59665, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (gaProps.iGAI = 4) Then
			fBase = 0
			fBase = (fBase) + (65)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Grille Price", fBase)
			AddPricingHistory("Grille Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59666, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (gaProps.iGAI = 4) Then
			fBase = 0
			fBase = (fBase) + (98)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Grille Price", fBase)
			AddPricingHistory("Grille Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59667, dRetailPrice, False)
		End If

		' Color Options is set only for the answers "Tan" and "Kaki", and only when IsVisible
		' returns true for the color question. Tan gives 330 or 495 and Kaki gives 438 or 660 by
		' width band. Widths above 104.1875 get no color amount.
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.QV27_BaseColor_BaseColorAnswer = "Tan") AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
			fBase = 0
			fBase = (fBase) + (330)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Color Options", fBase)
			AddPricingHistory("Color Options", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60247, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.QV27_BaseColor_BaseColorAnswer = "Tan") AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
			fBase = 0
			fBase = (fBase) + (495)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Color Options", fBase)
			AddPricingHistory("Color Options", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59670, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.QV27_BaseColor_BaseColorAnswer = "Kaki") AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
			fBase = 0
			fBase = (fBase) + (438)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Color Options", fBase)
			AddPricingHistory("Color Options", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59671, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.QV27_BaseColor_BaseColorAnswer = "Kaki") AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
			fBase = 0
			fBase = (fBase) + (660)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Color Options", fBase)
			AddPricingHistory("Color Options", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59672, dRetailPrice, False)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59651 (Pricing)"
	''' <summary>
	''' Splits the 5 3/8" depth into two height bands, (0, 79.1875] and (79.1875, 81.1875]. A height
	''' outside both bands, or a height field for which IsVisible returns false, calls neither sub
	''' and sets no Base Price.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59651(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree)) AndAlso (winProps.DV8_FrameHeightValue <= 79.1875F) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59652(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If (winProps.DV8_FrameHeightValue > 79.1875F) AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59654(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59652 (Pricing)"
	''' <summary>
	''' Base Price for the lower height band: 1926 for widths up to 70.375 and 3198 for widths up to
	''' 104.1875. R59654 sets the same two amounts and differs only in the history identifiers, so
	''' an amount changed here must also be changed there to keep both height bands priced alike.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59652(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dRetailPrice As Single
		
		Dim fBase As Single
		
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (1926)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59649, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (3198)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59656, dRetailPrice, False)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59654 (Pricing)"
	''' <summary>
	''' Upper height band for the 5 3/8" depth. Its amounts match R59652, but it records identifiers
	''' 59653 and 59655 instead.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59654(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dRetailPrice As Single
		
		Dim fBase As Single
		
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (1926)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59653, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (3198)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59655, dRetailPrice, False)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59658 (Pricing)"
	''' <summary>
	''' Uses the same height split as R59651 and is reached for both the 6 5/8" and 7 1/4" depths,
	''' so those two depths share one price table.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59658(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree)) AndAlso (winProps.DV8_FrameHeightValue <= 79.1875F) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59659(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If (winProps.DV8_FrameHeightValue > 79.1875F) AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59662(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59659 (Pricing)"
	''' <summary>
	''' Base Price for the deeper jambs in the lower height band: 1950 or 3224 by width band. These
	''' are 24 and 26 more than the 5 3/8" amounts of 1926 and 3198.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59659(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dRetailPrice As Single
		
		Dim fBase As Single
		
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (1950)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59657, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (3224)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59660, dRetailPrice, False)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59662 (Pricing)"
	''' <summary>
	''' Upper height band for the deeper jambs. It sets the same amounts as R59659 and records
	''' different history identifiers.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59662(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dRetailPrice As Single
		
		Dim fBase As Single
		
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (1950)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59663, dRetailPrice, False)
		End If

		If (winProps.DV9_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fBase = 0
			fBase = (fBase) + (3224)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 59661, dRetailPrice, False)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R60011 (Pricing)"
	''' <summary>
	''' Flat pricing for AstragalKS doors. No width or height test is made, so the jamb depth alone
	''' picks a Base Price of 963 or 975. The grille and color amounts are each half of R60248's
	''' narrow-band amounts: 22.5 from 45, 32.5 from 65, 165 from 330 and 219 from 438.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R60011(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dRetailPrice As Single
		
		Dim fBase As Single
		
		If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			fBase = 0
			fBase = (fBase) + (963)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60010, dRetailPrice, False)
		End If

		If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			fBase = 0
			fBase = (fBase) + (975)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Base Price", fBase)
			AddPricingHistory("Base Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60012, dRetailPrice, False)
		End If

		' Grille Price here tests only iGAI and checks the visibility of no field. An iGAI other
		' than 3 or 4 sets no grille amount.
		If (gaProps.iGAI = 3) Then
			fBase = 0
			fBase = (fBase) + (22.5F)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Grille Price", fBase)
			AddPricingHistory("Grille Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60252, dRetailPrice, False)
		End If

		If (gaProps.iGAI = 4) Then
			fBase = 0
			fBase = (fBase) + (32.5F)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Grille Price", fBase)
			AddPricingHistory("Grille Price", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60250, dRetailPrice, False)
		End If

		' Unlike the grille tests, the color tests still require IsVisible to return true for the
		' color question.
		If (winProps.QV27_BaseColor_BaseColorAnswer = "Tan") AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
			fBase = 0
			fBase = (fBase) + (165)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Color Options", fBase)
			AddPricingHistory("Color Options", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60253, dRetailPrice, False)
		End If

		If (winProps.QV27_BaseColor_BaseColorAnswer = "Kaki") AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
			fBase = 0
			fBase = (fBase) + (219)

			dRetailPrice = fBase
			winPMC.SetPriceModValue("Color Options", fBase)
			AddPricingHistory("Color Options", fBase, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60254, dRetailPrice, False)
		End If
	End Sub
#End Region
#Region "GeneratePriceMods_PB4_R59474 (Pricing)"
	''' <summary>
	''' Makes the same complementary product-type split as R59650, so each window goes to exactly
	''' one of R60220 or R60211.
	''' </summary>
	<JitInPKCaching> _
	Private Sub GeneratePriceMods_PB4_R59474(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.iPType <> ProductTypes.AstragalKS_PBSlidingPatioDoor) Then
			GeneratePriceMods_PB4_R60220(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If (winProps.iPType = ProductTypes.AstragalKS_PBSlidingPatioDoor) Then
			GeneratePriceMods_PB4_R60211(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
#End Region

End Class
