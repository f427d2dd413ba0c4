' Computes window price modifiers for one unit by walking a tree of private methods. Dispatchers
' test the base jamb depth answer, the product type or a frame height band, and leaf methods pick
' a frame width band and write a fixed amount to the "Base Price" entry of the passed
' PriceModContainer. Each write is paired with an AddPricingHistory call that carries the same
' amount, the operator "=" or "-" and a per-rule id, so the container and the history stay in
' step. Bands exclude their lower bound and include their upper bound, so at most one band fires
' per method. Values at or below zero, or above the top band, write nothing. The wsProps and
' gaProps arguments are only passed along and never read.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	
	''' <summary>
	''' Picks one of six frame width bands, from above 0 up to 121.9375, and writes that band's
	''' fixed base price. Unlike the other leaf methods it never consults IsVisible on the width
	''' field, so the price depends on the width value alone. For example, a width of 75 falls in
	''' the band above 70.375 up to 83.375 and yields 1883.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59342(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		' Receives the same amount as the price, so the history entry records the value actually
		' applied.
		Dim curQuestionVal As Single
		Dim fTotalBasePrice As Single
		If (winProps.DV9_FrameWidthValue > 0) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) Then
			' Resetting to zero and then adding a constant makes the result exactly that constant.
			' The band amount never accumulates with an earlier value.
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1364
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			' The history entry uses "=" because the value is set outright rather than adjusted.
			' Each band passes its own id, so the history shows which band fired.
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 38457, curQuestionVal, False)
		End If
		' A width of exactly 59.375 belongs to the previous band, because that test used <= and
		' this one uses >. The same rule holds at every later boundary.
		If winProps.DV9_FrameWidthValue > 59.375 AndAlso (winProps.DV9_FrameWidthValue <= 70.375) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1446
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59344, curQuestionVal, False)
		End If
		If winProps.DV9_FrameWidthValue > 70.375 AndAlso (winProps.DV9_FrameWidthValue <= 83.375) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1883
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59346, curQuestionVal, False)
		End If
		If winProps.DV9_FrameWidthValue > 83.375 AndAlso (winProps.DV9_FrameWidthValue <= 94.25) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 2330
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59348, curQuestionVal, False)
		End If
		If winProps.DV9_FrameWidthValue > 94.25 AndAlso (winProps.DV9_FrameWidthValue <= 102.4375) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 2621
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59350, curQuestionVal, False)
		End If
		' This is the top band, so widths above 121.9375 leave Base Price unwritten by this
		' method.
		If winProps.DV9_FrameWidthValue > 102.4375 AndAlso (winProps.DV9_FrameWidthValue <= 121.9375) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 2898
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59352, curQuestionVal, False)
		End If
	End Sub
	
	''' <summary>
	''' Routes on the base jamb depth answer. "5 3/8"" goes to the R59953 height dispatcher, and "6
	''' 5/8"" and "7 1/4"" share R59965. The tests are exact string matches that include the inch
	''' mark, so any other text, or a variant spelling, adds no price on this path.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59952(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			GeneratePriceMods_PB4_R59953(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			GeneratePriceMods_PB4_R59965(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
	''' <summary>
	''' Splits on frame height: above 0 up to 79.1875 goes to R59954, and above 79.1875 up to
	''' 81.1875 goes to R59959. Both branches also require IsVisible to be true for the height free
	''' field. If that field is not visible, or the height exceeds 81.1875, neither leaf runs and no
	''' base price is written.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59953(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV8_FrameHeightValue > 0) AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue <= 79.1875) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59954(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.DV8_FrameHeightValue > 79.1875) AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59959(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
	''' <summary>
	''' Leaf for the shorter height band with the 5 3/8 jamb. It has four width bands up to 50.25,
	''' each guarded by IsVisible on the width free field. Example: a width of 40 with that field
	''' visible passes only the third test (above 38.3125, at most 44.8125) and writes 1024. A width
	''' above 50.25 writes nothing on this path.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59954(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		Dim curQuestionVal As Single
		Dim fTotalBasePrice As Single
		If (winProps.DV9_FrameWidthValue > 0) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 728.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59951, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 779.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59955, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1024
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59956, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 50.25) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1150.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59957, curQuestionVal, False)
		End If
	End Sub
	
	''' <summary>
	''' Uses the same width bands and visibility guards as R59954 but serves the taller height band.
	''' The first two amounts are slightly higher (734.5 and 786.5 against 728.5 and 779.5), and the
	''' last two are identical. Each band records its own history id.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59959(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		Dim curQuestionVal As Single
		Dim fTotalBasePrice As Single
		If (winProps.DV9_FrameWidthValue > 0) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 734.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59958, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 786.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59961, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1024
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59962, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 50.25) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1150.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59963, curQuestionVal, False)
		End If
	End Sub
	
	''' <summary>
	''' Dispatcher for the 6 5/8 and 7 1/4 jambs. The height split matches R59953, and a sill finish
	''' deduction may follow. The deduction block runs after the height dispatch and independently
	''' of it, so it applies even when no height band matched.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59965(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		Dim curQuestionVal As Single
		Dim fTotalBasePrice As Single
		If (winProps.DV8_FrameHeightValue > 0) AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue <= 79.1875) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59966(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.DV8_FrameHeightValue > 79.1875) AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
			GeneratePriceMods_PB4_R59972(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Applies only to series 19 with a sill finish answer other than "Unanswered". The lookup
		' is keyed on the containing unit's width and the current price book. The deduction reads
		' the current "Sill Finish" value, so its result only makes sense if that entry already
		' holds the amount to be reduced when this method runs.
		If winProps.iSeriesID = 19 AndAlso winProps.QV16_Frame_SillFinishAnswer <> "Unanswered" Then
			curQuestionVal = winPMC.ContainingUnit.Width
			fTotalBasePrice = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill", "0", curQuestionVal, 0, 0, m_iPriceBookID)
			' curQuestionVal is overwritten with the looked-up amount before the subtraction, so
			' the history records the deducted amount rather than the width. Example: a Sill
			' Finish of 120 and a lookup of 45 leave 75, which is logged with "-" and 45.
			curQuestionVal = fTotalBasePrice
			fTotalBasePrice = winPMC.GetPriceModValue("Sill Finish") - fTotalBasePrice
			winPMC.SetPriceModValue("Sill Finish", fTotalBasePrice)
			AddPricingHistory("Sill Finish", fTotalBasePrice, iUnit, -1, -1, -1, "-", 60222, curQuestionVal, False)
		End If
	End Sub
	
	''' <summary>
	''' Width-band leaf for the deeper jambs in the shorter height band. It uses the same four bands
	''' and IsVisible guards as R59954, with amounts 742, 794.5, 1037.5 and 1165.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59966(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		Dim curQuestionVal As Single
		Dim fTotalBasePrice As Single
		If (winProps.DV9_FrameWidthValue > 0) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 742
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59964, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 794.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59968, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1037.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59969, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 50.25) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1165
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59970, curQuestionVal, False)
		End If
	End Sub
	
	''' <summary>
	''' Taller-band counterpart of R59966. The first two amounts rise to 749 and 800, while the last
	''' two match R59966. Example: a width of 33 with the field visible passes only the second test
	''' and writes 800.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59972(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		Dim curQuestionVal As Single
		Dim fTotalBasePrice As Single
		If (winProps.DV9_FrameWidthValue > 0) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 749
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59971, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 32.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 800
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59973, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 38.3125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1037.5
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59974, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 44.8125) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 50.25) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1165
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 59975, curQuestionVal, False)
		End If
	End Sub
	
	''' <summary>
	''' Routes on product type. The two tests are complementary, so exactly one branch runs for
	''' every unit: PT_SIXTYFIVETILT goes to R59977, and all other types go to R60224.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59521(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If winProps.iPType <> ProductTypes.PT_SIXTYFIVETILT Then
			GeneratePriceMods_PB4_R60224(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iPType = ProductTypes.PT_SIXTYFIVETILT Then
			GeneratePriceMods_PB4_R59977(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
	''' <summary>
	''' Uses the same jamb depth routing as R59952, leading to R59528 for 5 3/8 and to R59531 for
	''' the two deeper depths. Any other answer writes nothing.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R60224(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			GeneratePriceMods_PB4_R59528(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			GeneratePriceMods_PB4_R59531(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
	''' <summary>
	''' Height split with the same bounds as R59953 but without IsVisible checks, so a hidden height
	''' field still selects a band. A height of 80 goes to R59529, while exactly 79.1875 goes to
	''' R59519.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59528(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV8_FrameHeightValue > 0) AndAlso (winProps.DV8_FrameHeightValue <= 79.1875) Then
			GeneratePriceMods_PB4_R59519(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.DV8_FrameHeightValue > 79.1875) AndAlso (winProps.DV8_FrameHeightValue <= 81.1875) Then
			GeneratePriceMods_PB4_R59529(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
	''' <summary>
	''' Six width bands with the same bounds as R59342 but lower amounts. The first band tests only
	''' the width value, while the five wider bands also need IsVisible on the width free field.
	''' Example: a width of 50 writes 1106 whatever the visibility, but a width of 65 writes 1173
	''' only when the field is visible and nothing otherwise.
	''' </summary>
	<JitInPKCaching()>
	Private Sub GeneratePriceMods_PB4_R59519(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
		Dim curQuestionVal As Single
		Dim fTotalBasePrice As Single
		If (winProps.DV9_FrameWidthValue > 0) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1106
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 38328, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 59.375) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1173
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 38333, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 70.375) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 83.375) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1551
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 38342, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 83.375) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 94.25) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 1958
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 38347, curQuestionVal, False)
		End If
		If (winProps.DV9_FrameWidthValue > 94.25) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 102.4375) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 2169
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 38352, curQuestionVal, False)
		End If
		' Top band, so widths above 121.9375 leave Base Price unwritten by this method.
		If (winProps.DV9_FrameWidthValue > 102.4375) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 121.9375) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			fTotalBasePrice = 0
			fTotalBasePrice = fTotalBasePrice + 2397
			curQuestionVal = fTotalBasePrice
			winPMC.SetPriceModValue("Base Price", fTotalBasePrice)
			AddPricingHistory("Base Price", fTotalBasePrice, iUnit, -1, -1, -1, "=", 38357, curQuestionVal, False)
		End If
	End Sub
	
End Class
