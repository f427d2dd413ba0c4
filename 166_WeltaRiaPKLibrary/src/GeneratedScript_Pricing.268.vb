' Sets two glass price modifiers on a window's PriceModContainer, "LowE-Plus Glass - Non-Stock"
' and "LowE-Plus Glass - Stock", from a table keyed first on frame width and then on frame height.
' Two dispatchers, R86022 and R86038, each choose one width band and pass every argument unchanged
' to a height-band method. Each height-band method writes one flat amount to both modifier names
' and logs one pricing-history entry per write, tagged with a costed-part number. Width and height
' count only when IsVisible returns true for their free fields; otherwise no band matches and no
' modifier is set or logged.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PB9"

	''' <summary>
	''' Three disjoint width bands, so at most one child runs: width ≤ 102.5625 goes to R86023,
	''' 102.5625 &lt; width ≤ 122.0625 goes to R86027, and width &gt; 122.0625 goes to R86032. For
	''' example, width 110 takes the middle band. If D9_FrameWidthFree is not visible, all three
	''' tests fail and winPMC gets no calls at all.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R86022(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		' The boundary value 102.5625 itself belongs to this lower band, because the test is ≤ and
		' the next test uses a strict >.
		If (winProps.DV9_FrameWidthValue <= 102.5625 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86023(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV9_FrameWidthValue > 102.5625 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree)) Then
			' The visibility test repeats the outer one; both the lower bound and the upper bound
			' must hold to enter the middle band.
			If (winProps.DV9_FrameWidthValue <= 122.0625 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree)) Then
				GeneratePriceMods_PB9_R86027(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
		End If

		' A width of exactly 122.0625 was already taken by the middle band. A width of 122.07
		' lands here.
		If (winProps.DV9_FrameWidthValue > 122.0625 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86032(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

	End Sub
	''' <summary>
	''' Width band up to 102.5625: height ≤ 81 prices both glass entries at 669, and a taller frame
	''' prices them at 872. Both names always get the same amount within one height band.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R86023(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		' The height branch also needs D3_FrameHeightFree to be visible. A height of exactly 81
		' takes this 669 branch.
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86021"
			' The subtotal starts at zero and gets one constant added, so dSubTotal and
			' dBaseAmount are equal. Single holds these whole amounts exactly.
			Dim dSubTotal As Single = 0
			dSubTotal += 669
			Dim dBaseAmount As Single = dSubTotal
			' The modifier is addressed by name, so the Non-Stock and Stock entries are separate
			' keys and are written independently.
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			' Each history entry records the same amount twice, as the value and as the base
			' amount, with operator "=". The CP number 86021 identifies which table cell produced
			' it.
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86021, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86024"
			' The reused locals must be reset to zero here; without the reset, += would carry 669
			' over and log 1338 for the Stock entry.
			dSubTotal = 0
			dSubTotal += 669
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86024, dBaseAmount, False)
#End Region


#End Region

		End If

		' This branch excludes the ≤ 81 branch above, so exactly one pair of writes happens when
		' the height is visible. For example, height 90 gives 872 to both names.
		If (winProps.DV3_FrameHeightValue > 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86025"
			Dim dSubTotal As Single = 0
			dSubTotal += 872
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86025, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86026"
			dSubTotal = 0
			dSubTotal += 872
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86026, dBaseAmount, False)
#End Region


#End Region

		End If
	End Sub
	''' <summary>
	''' Middle width band. Both height bands price at 899, so height changes only which CP numbers
	''' are logged (86028/86029 versus 86030/86031). Height still matters in one other way: if
	''' D3_FrameHeightFree is hidden, nothing is set.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R86027(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86028"
			Dim dSubTotal As Single = 0
			dSubTotal += 899
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86028, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86029"
			dSubTotal = 0
			dSubTotal += 899
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86029, dBaseAmount, False)
#End Region


#End Region

		End If

		' Same 899 amount as the branch above. Only the CP numbers 86030 and 86031 in the history
		' tell a tall frame apart from a short one.
		If (winProps.DV3_FrameHeightValue > 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86030"
			Dim dSubTotal As Single = 0
			dSubTotal += 899
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86030, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86031"
			dSubTotal = 0
			dSubTotal += 899
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86031, dBaseAmount, False)
#End Region


#End Region

		End If
	End Sub
	''' <summary>
	''' Widest band of the first table: height ≤ 81 gives 985 and a taller frame gives 1296. These
	''' are the highest amounts in that table.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R86032(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86033"
			Dim dSubTotal As Single = 0
			dSubTotal += 985
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86033, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86034"
			dSubTotal = 0
			dSubTotal += 985
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86034, dBaseAmount, False)
#End Region


#End Region

		End If

		' Worked case: width 130 and height 84 reach R86032 from R86022, and both glass entries
		' are set to 1296 with CP numbers 86035 and 86036.
		If (winProps.DV3_FrameHeightValue > 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86035"
			Dim dSubTotal As Single = 0
			dSubTotal += 1296
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86035, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86036"
			dSubTotal = 0
			dSubTotal += 1296
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86036, dBaseAmount, False)
#End Region


#End Region

		End If
	End Sub
	''' <summary>
	''' Second width table with a single split at 116.5: width ≤ 116.5 goes to R86039 and anything
	''' wider goes to R86043. The same visibility gate on D9_FrameWidthFree applies, so a hidden
	''' width sets nothing.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R86038(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV9_FrameWidthValue <= 116.5 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86039(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV9_FrameWidthValue > 116.5 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86043(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

	End Sub
	''' <summary>
	''' Narrow band of the second table: height ≤ 81 gives 747 and a taller frame gives 1088,
	''' written to both glass names.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R86039(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86037"
			' The same single-constant pattern as above: the subtotal equals the base amount, and
			' both are logged with CP 86037.
			Dim dSubTotal As Single = 0
			dSubTotal += 747
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86037, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86040"
			' Reset before the Stock entry, for the same reason as in the other methods, so 747 is
			' written and not 1494.
			dSubTotal = 0
			dSubTotal += 747
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86040, dBaseAmount, False)
#End Region


#End Region

		End If

		' Taller frames in this band jump from 747 to 1088. A height of 81.5 already lands here,
		' because the split is strict at 81.
		If (winProps.DV3_FrameHeightValue > 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86041"
			Dim dSubTotal As Single = 0
			dSubTotal += 1088
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86041, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86042"
			dSubTotal = 0
			dSubTotal += 1088
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86042, dBaseAmount, False)
#End Region


#End Region

		End If
	End Sub
	''' <summary>
	''' Wide band of the second table: height ≤ 81 gives 889 and a taller frame gives 1161.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R86043(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86044"
			' For example, width 120 and height 80 reach this branch through R86038, and both
			' glass entries become 889.
			Dim dSubTotal As Single = 0
			dSubTotal += 889
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86044, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86045"
			dSubTotal = 0
			dSubTotal += 889
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86045, dBaseAmount, False)
#End Region


#End Region

		End If

		' Worked case: width 120 and height 82 pass the > 116.5 test in R86038 and the > 81 test
		' here, so both entries become 1161 with CP numbers 86046 and 86047.
		If (winProps.DV3_FrameHeightValue > 81 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree)) Then
#Region "Generate PriceMods For Costed Parts"

#Region "Generate Price Mods For CP 86046"
			Dim dSubTotal As Single = 0
			dSubTotal += 1161
			Dim dBaseAmount As Single = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86046, dBaseAmount, False)
#End Region


#Region "Generate Price Mods For CP 86047"
			' Last write of the chain. The Stock entry gets the same 1161 as the Non-Stock entry,
			' after a fresh reset from zero.
			dSubTotal = 0
			dSubTotal += 1161
			dBaseAmount = dSubTotal
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dSubTotal)
			Me.AddPricingHistory("LowE-Plus Glass - Stock", dSubTotal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 86047, dBaseAmount, False)
#End Region


#End Region

		End If
	End Sub

#End Region

End Class
