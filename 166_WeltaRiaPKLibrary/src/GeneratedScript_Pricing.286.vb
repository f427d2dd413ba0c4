' Prices the base of a window unit by walking a fixed decision tree. The outer routines test frame
' width, frame height or series number and pass control to narrower routines. The innermost
' routines choose an amount from the jamb depth answer, write it into the caller's
' PriceModContainer under "Base Price" and log the same amount through AddPricingHistory for unit
' iUnit. All five arguments are passed down unchanged, and no routine here reads wsProps or
' gaProps itself. A unit whose height or width is hidden or out of range, or whose jamb depth
' matches none of the listed answers, gets no Base Price from this tree.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing


	'///////////////////////////////////////////////////////
	'//******** BEGIN PRICING GENERATED SCRIPT ********///
	'//*****================================*****//
	'//*****   PRICING MODIFIER SCRIPTS     *****//
	'//*****================================*****//

	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77658(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Frame height picks the leaf. A height of exactly 81.1875 still takes this first branch,
		' and 81.25 takes the second. Both tests also require the height field to be visible, so a
		' hidden height sets no Base Price at all. The two ranges do not overlap, so at most one
		' leaf runs per call.
		If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77662(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77663(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Leaf for the lower height band under R77658. A 5 1/2 or 5 3/8 inch jamb depth sets Base
	''' Price to 4961, and a 7 1/4 or 6 5/8 inch depth sets 5059. Any other answer, an empty one
	''' included, leaves winPMC and the history untouched.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77662(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The answer must equal one of these literals, trailing inch mark included. All four
		' literals differ, so at most one of this method's two blocks can run.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			' The delta starts at zero and gets one constant, so the amount written is exactly
			' that constant, here 4961.
			fTempPriceMod_Delta += 4961
			' A second variable with the same value, passed as the separate base-price argument of
			' the history entry.
			Dim fBasePrice As Single = fTempPriceMod_Delta
			' Writes the amount into this window's container under the "Base Price" key before
			' logging it, so the container and the history carry the same number.
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			' Logs the change with the "=" operator and a constant that is different for every
			' block in the tree. The three -1 arguments and the trailing False are the same in
			' every block.
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79267, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 5059
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			' Same logging as the shallower pair, but with this block's own constant and amount
			' 5059.
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79268, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Upper height band under R77658, for heights above 81.1875. It uses the same jamb-depth
	''' split, with 8492 for the shallower pair and 8590 for the deeper pair.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77663(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 8492
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			' The history gets 8492 both as the delta and as the base price, because both
			' variables hold the single constant.
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79269, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 8590
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79270, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Same height split and thresholds as R77658, but routed to the R77664 and R77665 leaves. Only
	''' the amounts those leaves write differ.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77659(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77664(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77665(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Lower-height leaf for R77659: 5341 for a 5 1/2 or 5 3/8 inch depth, and 5449 for a 7 1/4 or
	''' 6 5/8 inch depth.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77664(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 5341
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79271, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 5449
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79272, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Upper-height leaf for R77659: 9518 or 9626 by the same depth pairs. For example, a visible
	''' height of 90 with a 6 5/8 inch depth goes R77659 to R77665 and writes 9626.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77665(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 9518
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79273, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 9626
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79274, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Same height split again, leading to R77666 and R77667.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77660(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77666(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77667(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Lower-height leaf for R77660: 6199 or 6306. The gap between the two depth pairs is 107 here,
	''' but 98 in R77662, 108 in R77664 and 127 in R77668. Each amount is a separate constant, not
	''' derived from another, so a price change has to be made leaf by leaf.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77666(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 6199
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79275, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 6306
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79276, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Upper-height leaf for R77660: 11027 for the shallower pair and 11135 for the deeper pair.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77667(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 11027
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79277, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 11135
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79278, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Same height split, leading to R77668 and R77669.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77661(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77668(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77669(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Lower-height leaf for R77661: 6892 for the shallower pair and 7019 for the deeper pair.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77668(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 6892
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79279, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 7019
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79280, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Upper-height leaf for R77661: 12177 or 12304 by jamb depth.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77669(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 12177
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79281, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 12304
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79282, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Splits on frame width first and on height second. A width with 0 &lt; width &lt;= 116.1875
	''' goes to R77670, and 116.1875 &lt; width &lt;= 138.1875 goes to R77671. A width of zero or
	''' less, a width above 138.1875, or a hidden width matches neither test, and nothing is priced.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77311(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' A width of exactly 116.1875 takes this branch, while 116.25 falls to the next test. The
		' lower bound is strict, so a width of 0 is excluded.
		If winProps.DV9_FrameWidthValue <= 116.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			GeneratePriceMods_PB9_R77670(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' For example, a width of 138.1875 is accepted here, while 140 matches no branch.
		If winProps.DV9_FrameWidthValue > 116.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 138.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			GeneratePriceMods_PB9_R77671(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Height split for the narrower width band. Its thresholds match R77658, and it leads to
	''' R77672 and R77673.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77670(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77672(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77673(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Narrow and low frame, with width up to 116.1875 and height up to 81.1875: 6990 for a 5 3/8
	''' or 5 1/2 inch depth, 7098 for 6 5/8 or 7 1/4. The literals are listed in the reverse order
	''' from the R77662 group, which changes nothing because either literal satisfies the OrElse.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77672(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			' For example, width 100, height 80 and a 5 3/8 inch depth reach this block through
			' R77311, R77670 and R77672, so the Base Price is 6990.
			fTempPriceMod_Delta += 6990
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79283, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 7098
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79284, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Narrow and tall frame, with height above 81.1875: 11919 for the shallower pair, 12027 for
	''' the deeper pair.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77673(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 11919
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79285, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			' With width 100, height 85 and a 7 1/4 inch depth, this block writes 12027.
			fTempPriceMod_Delta += 12027
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79286, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Height split for the wider width band (116.1875 to 138.1875), leading to R77674 and R77675.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77671(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77674(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			GeneratePriceMods_PB9_R77675(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Wide and low frame: 7504 for a 5 3/8 or 5 1/2 inch depth, 7632 for a 6 5/8 or 7 1/4 inch
	''' depth.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77674(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 7504
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79287, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 7632
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79288, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Wide and tall frame: 13326 or 13453 by jamb depth, the largest amounts set in this file.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77675(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 13326
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79289, fBasePrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			'// Add/deduct adjustment amount using Delta
			Dim fTempPriceMod_Delta As Single = 0
			fTempPriceMod_Delta += 13453
			Dim fBasePrice As Single = fTempPriceMod_Delta
			winPMC.SetPriceModValue("Base Price", fTempPriceMod_Delta)
			AddPricingHistory("Base Price", fTempPriceMod_Delta, iUnit, -1, -1, -1, "=", 79290, fBasePrice, False)
		End If
	End Sub

	''' <summary>
	''' Chooses a routine by series number: 18 runs R77803, 1 runs R77804, and any other value adds
	''' nothing here. A single series number cannot match both tests, so at most one routine runs.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77040(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.iSeriesID = 18 Then
			GeneratePriceMods_PB9_R77803(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iSeriesID = 1 Then
			GeneratePriceMods_PB9_R77804(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	'//*****================================*****//
	'//*****   END PRICING MODIFIER SCRIPTS *****//
	'//*****================================*****//
	'//******** END PRICING GENERATED SCRIPT ********///
	'///////////////////////////////////////////////////////

End Class
