' Sets a window's "Base Price" modifier from a fixed table keyed by frame width, glazing method
' and frame height. R66237 picks a width band. Dispatchers (R65686, R65687, R66238, R66240) then
' pick one of three glazing groups. Leaf methods compare the frame height with 81 and write one
' constant through winPMC.SetPriceModValue, then record it with AddPricingHistory. Every test also
' requires the tested field to pass IsVisible, so a hidden width, glazing or height field leaves
' the price untouched. All methods share one parameter list and pass it down unchanged, and only
' winProps, winPMC and iUnit are read.
Imports ZALDETIA.DataModel.PropertyAttributes
Imports ZALDETIA.Services

Partial Public Class GeneratedScript_Pricing
Inherits NonCS_Pricing

#Region " PCF: Vinyl-Single-Hung-Replacement: Price Attribute Formula: Dependent: (null)"

#Region " PCF: Vinyl-Single-Hung-Replacement: Price Attribute Formula: Controlling: Frame Height [D24_FrameHeight]"

	''' <summary>
	''' Leaf price table: 13112 when the frame height is above 81, 11106 when it is 81 or below. The
	''' two tests are complementary, so at most one price is written per call; a height of exactly
	''' 81.0 takes the second branch. A NaN height or a hidden height field matches neither branch,
	''' and the container is not touched.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65694(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' The accumulator starts at zero and receives a single constant, so its final value
			' equals that constant; any term added here changes both the stored price and the
			' history entry.
			Dim dnR65695 As Single = 0

			'price = 13112.000000
			dnR65695 += 13112.0F

			' The copy is passed as the last numeric argument of AddPricingHistory, so the history
			' receives the same figure twice, once as the value and once as this number.
			Dim numR65695 As Single = dnR65695
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR65695)
			' History is recorded only after the price is set, using the same "Base Price" key.
			' Each branch passes its own integer identifier (65682 here, 73531 in the other
			' branch), so edit the identifier together with its branch.
			AddPricingHistory("Base Price", dnR65695, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65682, numR65695, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' Complement of the test above; for a height of 72 only this branch runs, setting
			' 11106.
			Dim dnR73579 As Single = 0

			'price = 11106.000000
			dnR73579 += 11106.0F

			Dim numR73579 As Single = dnR73579
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73579)
			AddPricingHistory("Base Price", dnR73579, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73531, numR73579, False)

		End If
	End Sub

	''' <summary>
	''' Same two-branch height table as R65694, with 12037 above 81 and 10236 at or below 81. A
	''' height of 81.5 sets 12037, and a height of 81 sets 10236.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65697(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR65698 As Single = 0

			'price = 12037.000000
			dnR65698 += 12037.0F

			Dim numR65698 As Single = dnR65698
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR65698)
			AddPricingHistory("Base Price", dnR65698, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65681, numR65698, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR73580 As Single = 0

			'price = 10236.000000
			dnR73580 += 10236.0F

			Dim numR73580 As Single = dnR73580
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73580)
			AddPricingHistory("Base Price", dnR73580, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73532, numR73580, False)

		End If
	End Sub

	''' <summary>
	''' Routes the glazing answer to one of three price tables: R65692, R65695, or R65698 for a
	''' five-answer group. The answer is a single string, so at most one route runs. The text must
	''' match the literals exactly, commas included. Any other answer, or a hidden glazing question,
	''' sets no price.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65686(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (DV4_Glass_GlazingMethod is equal to "Single Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Example: "Single Exterior & Interior" with a height of 90 reaches R65692 and sets
			' 13316.
			GeneratePriceMods_PB7_R65692(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (DV4_Glass_GlazingMethod is equal to "Thermo Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Example: "Thermo Exterior & Interior" with a height of 80 reaches R65695 and sets
			' 12123.
			GeneratePriceMods_PB7_R65695(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (Case 3 )
		Dim bCase3R65688 As Boolean = False
		'If (DV4_Glass_GlazingMethod is equal to "Exterior Set Only, Thermo" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' The flag is the OR of five answer tests. This first test needs no guard because the
			' flag was just set to False.
			bCase3R65688 = True
		End If
		'Interior Set Only, Thermo
		If (bCase3R65688 = False) Then
			' Each later test runs only while the flag is still False, so once any answer matches,
			' the flag stays True and the remaining comparisons are skipped.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65688 = True
			End If
		End If
		'Thermo Exterior Single Interior
		If (bCase3R65688 = False) Then
			' Third member of the group; mixing thermo and single panes still falls into the same
			' table as the set-only answers.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65688 = True
			End If
		End If
		'Exterior Set Only Single
		If (bCase3R65688 = False) Then
			' Fourth member; "Exterior Set Only, Single" needs the comma to match.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65688 = True
			End If
		End If
		If (bCase3R65688 = False) Then
			' Last member; no comment line precedes it, but it works exactly like the others.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65688 = True
			End If
		End If

		' The table is called once, after all five tests. Example: "Interior Set Only, Single"
		' with a height of 90 sets the flag, reaches R65698 and sets 15063.
		If (bCase3R65688) Then
			GeneratePriceMods_PB7_R65698(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Height table for "Single Exterior &amp; Interior" under R65686: 13316 above 81, 10582 at or
	''' below.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65692(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' Same single-constant accumulation as the other leaves; the history identifier for
			' this branch is 65683.
			Dim dnR65696 As Single = 0

			'price = 13316.000000
			dnR65696 += 13316.0F

			Dim numR65696 As Single = dnR65696
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR65696)
			AddPricingHistory("Base Price", dnR65696, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65683, numR65696, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' At or below 81 this branch records the identifier 73533 alongside 10582.
			Dim dnR73581 As Single = 0

			'price = 10582.000000
			dnR73581 += 10582.0F

			Dim numR73581 As Single = dnR73581
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73581)
			AddPricingHistory("Base Price", dnR73581, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73533, numR73581, False)

		End If
	End Sub

	''' <summary>
	''' Height table for "Thermo Exterior &amp; Interior" under R65686: 18377 above 81, 12123 at or
	''' below. This is the widest gap between the two height rows in this region, 6254.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65695(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR65697 As Single = 0

			'price = 18377.000000
			dnR65697 += 18377.0F

			Dim numR65697 As Single = dnR65697
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR65697)
			AddPricingHistory("Base Price", dnR65697, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65684, numR65697, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' A height of exactly 81 lands here and sets 12123.
			Dim dnR73582 As Single = 0

			'price = 12123.000000
			dnR73582 += 12123.0F

			Dim numR73582 As Single = dnR73582
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73582)
			AddPricingHistory("Base Price", dnR73582, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73534, numR73582, False)

		End If
	End Sub

	''' <summary>
	''' Height table for the five-answer group under R65686. Here the at-or-below-81 branch comes
	''' first, but the tests are complementary, so the order does not change the result: 11062 at or
	''' below 81, 15063 above.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65698(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR73583 As Single = 0

			'price = 11062.000000
			dnR73583 += 11062.0F

			Dim numR73583 As Single = dnR73583
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73583)
			' This branch, though it comes first, records 65688 while the branch above 81 records
			' 73535, so the identifiers do not follow the source order.
			AddPricingHistory("Base Price", dnR73583, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65688, numR73583, False)

		End If
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR73584 As Single = 0

			'price = 15063.000000
			dnR73584 += 15063.0F

			Dim numR73584 As Single = dnR73584
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73584)
			AddPricingHistory("Base Price", dnR73584, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73535, numR73584, False)

		End If
	End Sub

	''' <summary>
	''' Same three-way glazing dispatch as R65686, with the same five answers in the group, but
	''' routed to R65693, R65696 and R65699. Any other or hidden answer sets nothing.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65687(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (DV4_Glass_GlazingMethod is equal to "Single Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Example: "Single Exterior & Interior" with a height of 70 reaches R65693 and sets
			' 11716.
			GeneratePriceMods_PB7_R65693(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (DV4_Glass_GlazingMethod is equal to "Thermo Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Example: "Thermo Exterior & Interior" with a height of 85 reaches R65696 and sets
			' 16574.
			GeneratePriceMods_PB7_R65696(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (Case 3 )
		Dim bCase3R65689 As Boolean = False
		'If (DV4_Glass_GlazingMethod is equal to "Exterior Set Only, Thermo" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Starts the five-way OR; later tests are guarded by the flag still being False.
			bCase3R65689 = True
		End If
		'Interior Set Only, Thermo
		If (bCase3R65689 = False) Then
			' Skipped when the first test already matched.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65689 = True
			End If
		End If
		'Thermo Exterior Single Interior
		If (bCase3R65689 = False) Then
			' Same guard pattern, for the mixed thermo/single answer.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65689 = True
			End If
		End If
		'Exterior Set Only Single
		If (bCase3R65689 = False) Then
			' The comma in the literal must match the stored answer.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65689 = True
			End If
		End If
		If (bCase3R65689 = False) Then
			' Final group member, with the same guard.
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				bCase3R65689 = True
			End If
		End If

		' Example: "Exterior Set Only, Thermo" with a height of 81 reaches R65699 and sets 12909.
		If (bCase3R65689) Then
			GeneratePriceMods_PB7_R65699(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Height table for "Single Exterior &amp; Interior" under R65687: 12399 above 81, 11716 at or
	''' below.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65693(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR65699 As Single = 0

			'price = 12399.000000
			dnR65699 += 12399.0F

			Dim numR65699 As Single = dnR65699
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR65699)
			AddPricingHistory("Base Price", dnR65699, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65685, numR65699, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' A height of 60 takes this branch and records the identifier 73536 with 11716.
			Dim dnR73585 As Single = 0

			'price = 11716.000000
			dnR73585 += 11716.0F

			Dim numR73585 As Single = dnR73585
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73585)
			AddPricingHistory("Base Price", dnR73585, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73536, numR73585, False)

		End If
	End Sub

	''' <summary>
	''' Height table for "Thermo Exterior &amp; Interior" under R65687: 16574 above 81, 14465 at or
	''' below.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65696(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR65702 As Single = 0

			'price = 16574.000000
			dnR65702 += 16574.0F

			Dim numR65702 As Single = dnR65702
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR65702)
			AddPricingHistory("Base Price", dnR65702, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65690, numR65702, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' At or below 81 this branch sets 14465 and records 73537.
			Dim dnR73586 As Single = 0

			'price = 14465.000000
			dnR73586 += 14465.0F

			Dim numR73586 As Single = dnR73586
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73586)
			AddPricingHistory("Base Price", dnR73586, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73537, numR73586, False)

		End If
	End Sub

	''' <summary>
	''' Height table for the five-answer group under R65687: 14800 above 81, 12909 at or below.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65699(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR65705 As Single = 0

			'price = 14800.000000
			dnR65705 += 14800.0F

			Dim numR65705 As Single = dnR65705
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR65705)
			AddPricingHistory("Base Price", dnR65705, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 65689, numR65705, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' This is the last branch of the height region. A height of 81 or less sets 12909 with
			' the identifier 73538.
			Dim dnR73587 As Single = 0

			'price = 12909.000000
			dnR73587 += 12909.0F

			Dim numR73587 As Single = dnR73587
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73587)
			AddPricingHistory("Base Price", dnR73587, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73538, numR73587, False)

		End If
	End Sub

#End Region

#Region " PCF: Vinyl-Single-Hung-Replacement: Price Attribute Formula: Controlling: Frame Width [D5_FrameWidth]"

	''' <summary>
	''' Entry point for the width-keyed tables. A width above 0 and up to 116.5 goes to R66238, and
	''' a width above 116.5 and up to 138.5 goes to R66240. The bounds meet without overlap: exactly
	''' 116.5 belongs to the first band and 116.6 to the second. A width of 0 or less, above 138.5,
	''' or not visible, sets no price.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66237(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameWidth <= 116.5" and frameWidth > 0" )
		If (winProps.DV5_FrameWidthValue <= 116.5F) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue > 0.0F) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			' Example: a width of 100 passes both bounds of the first band and reaches R66238.
			GeneratePriceMods_PB7_R66238(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (frameWidth <= 138.5" and frameWidth > 116.5" )
		If (winProps.DV5_FrameWidthValue <= 138.5F) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue > 116.5F) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
			' Example: a width of 120 fails the first band's upper bound and reaches R66240 here.
			GeneratePriceMods_PB7_R66240(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Glazing dispatch for the narrower width band. It uses the same five group answers as R65686,
	''' tested in a different order; only one answer can match, so the order has no effect.
	''' Unmatched or hidden answers set nothing.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66238(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (DV4_Glass_GlazingMethod is equal to "Single Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Routes "Single Exterior & Interior" to R66243, e.g. a height of 90 sets 13578.
			GeneratePriceMods_PB7_R66243(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (DV4_Glass_GlazingMethod is equal to "Thermo Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Routes "Thermo Exterior & Interior" to R66249.
			GeneratePriceMods_PB7_R66249(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (Case 3 )
		Dim bCase3R66241 As Boolean = False
		'If (DV4_Glass_GlazingMethod is equal to "Thermo Exterior Single Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' First test of the OR chain; it needs no guard because the flag was just set to
			' False.
			bCase3R66241 = True
		End If
		'Exterior Set Only Single
		If (bCase3R66241 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' Guarded like every later test, so it runs only while no earlier group answer has
				' matched.
				bCase3R66241 = True
			End If
		End If
		'Case "Exterior Set Only, Thermo"
		If (bCase3R66241 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' This test is preceded by a comment written as a Case label, but it is an
				' ordinary guarded If like the others.
				bCase3R66241 = True
			End If
		End If
		'Interior Set Only, Single
		If (bCase3R66241 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' Fourth group member, with the same guard.
				bCase3R66241 = True
			End If
		End If
		'Interior Set Only, Thermo
		If (bCase3R66241 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' Last group member; after it the flag alone decides the call below.
				bCase3R66241 = True
			End If
		End If

		If (bCase3R66241) Then
			' Example: a width of 100, "Interior Set Only, Thermo" and a height of 81 set the
			' flag, reach R66247 and set 12355.
			GeneratePriceMods_PB7_R66247(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Height table for "Single Exterior &amp; Interior" in the narrower width band: 13578 above
	''' 81, 11716 at or below.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66243(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR66245 As Single = 0

			'price = 13578.000000
			dnR66245 += 13578.0F

			Dim numR66245 As Single = dnR66245
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR66245)
			AddPricingHistory("Base Price", dnR66245, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 66236, numR66245, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' At or below 81 this branch sets 11716, the same figure as R65693's lower row, but it
			' records its own identifier, 73539.
			Dim dnR73588 As Single = 0

			'price = 11716.000000
			dnR73588 += 11716.0F

			Dim numR73588 As Single = dnR73588
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73588)
			AddPricingHistory("Base Price", dnR73588, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73539, numR73588, False)

		End If
	End Sub

	''' <summary>
	''' Height table for "Thermo Exterior &amp; Interior" in the narrower width band: 15994 above
	''' 81, 13316 at or below. Worked path: width 100, thermo, height 81 goes through R66237, R66238
	''' and here, ending in 13316.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66249(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' The local name ends in 66240 and the history identifier is 66241; neither ties this
			' branch to the methods with those numbers.
			Dim dnR66240 As Single = 0

			'price = 15994.000000
			dnR66240 += 15994.0F

			Dim numR66240 As Single = dnR66240
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR66240)
			AddPricingHistory("Base Price", dnR66240, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 66241, numR66240, False)

		End If
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' A height of exactly 81 takes this branch and records 73540.
			Dim dnR73589 As Single = 0

			'price = 13316.000000
			dnR73589 += 13316.0F

			Dim numR73589 As Single = dnR73589
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73589)
			AddPricingHistory("Base Price", dnR73589, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73540, numR73589, False)

		End If
	End Sub

	''' <summary>
	''' Height table for the five-answer group in the narrower width band, with the at-or-below
	''' branch first: 12355 at or below 81, 14683 above. The branches are complementary, so their
	''' order does not matter.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66247(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (frameHeight <= 81" )
		If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			Dim dnR66244 As Single = 0

			'price = 12355.000000
			dnR66244 += 12355.0F

			Dim numR66244 As Single = dnR66244
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR66244)
			AddPricingHistory("Base Price", dnR66244, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 66242, numR66244, False)

		End If
		'If (frameHeight > 81" )
		If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then

			' Above 81 this branch sets 14683 and records the identifier 73541.
			Dim dnR73590 As Single = 0

			'price = 14683.000000
			dnR73590 += 14683.0F

			Dim numR73590 As Single = dnR73590
			'Call PMC to Set Price
			winPMC.SetPriceModValue("Base Price", dnR73590)
			AddPricingHistory("Base Price", dnR73590, iUnit, -1.0F, WeltaRia.SubUnitTypes.INVALID, -1.0F, "=", 73541, numR73590, False)

		End If
	End Sub

	''' <summary>
	''' Glazing dispatch for the wider width band (above 116.5 up to 138.5). It routes "Single
	''' Exterior &amp; Interior" to R66246, "Thermo Exterior &amp; Interior" to R66250, and the same
	''' five-answer group to R66248, again with at most one route per call.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R66240(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		'If (DV4_Glass_GlazingMethod is equal to "Single Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Example: a width of 120 with "Single Exterior & Interior" reaches R66246 here.
			GeneratePriceMods_PB7_R66246(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (DV4_Glass_GlazingMethod is equal to "Thermo Exterior & Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Example: a width of 130 with "Thermo Exterior & Interior" reaches R66250.
			GeneratePriceMods_PB7_R66250(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		'If (Case 3 )
		Dim bCase3R66242 As Boolean = False
		'If (DV4_Glass_GlazingMethod is equal to "Thermo Exterior Single Interior" )
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			' Starts the five-way OR for the wider band.
			bCase3R66242 = True
		End If
		'Interior Set Only, Thermo
		If (bCase3R66242 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' Runs only while the flag is still False.
				bCase3R66242 = True
			End If
		End If
		'Exterior Set Only, Thermo
		If (bCase3R66242 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' Same guard; the comment above names this answer exactly.
				bCase3R66242 = True
			End If
		End If
		'Exterior Set Only, Single
		If (bCase3R66242 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' Same guard pattern for the single-pane exterior answer.
				bCase3R66242 = True
			End If
		End If
		'Interior Set Only, Single
		If (bCase3R66242 = False) Then
			If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
				' Last group member tested before the flag is used.
				bCase3R66242 = True
			End If
		End If

		If (bCase3R66242) Then
			' Example: a width of 125 with "Exterior Set Only, Single" sets the flag and calls
			' R66248 once, whatever the height.
			GeneratePriceMods_PB7_R66248(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

#End Region

#End Region

End Class
