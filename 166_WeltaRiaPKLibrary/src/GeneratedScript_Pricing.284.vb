' Sets a window's "Base Price" by walking a tree of private subs that each take the same five
' arguments and pass them down unchanged. The branch points read only winProps: product type
' iPType, then a frame width band, then whether frame height is at most or above 81.1875, and last
' the base jamb depth answer. Each leaf writes a fixed amount to "Base Price" in winPMC and
' records it through AddPricingHistory with its own numeric id. A leaf is reached only when the
' width and height inputs pass IsVisible and their values fall inside a band; otherwise winPMC is
' left as it was.
Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports ZALDETIA.ProductLibrary
Imports ZALDETIA.PricingLibrary
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	''' <summary>
	''' Width branch for one price table. Widths in (0, 116.1875] go to R77632 and widths in
	''' (116.1875, 138.1875] go to R77633. The outer and inner tests together form half-open bands,
	''' so a width of exactly 116.1875 lands only in the first band. Widths at or below zero, widths
	''' above 138.1875, and a hidden width input set no price.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77307(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' The outer test caps the band at the top, and the nested test adds the lower bound so
		' zero and negative widths are skipped.
		If (winProps.DV9_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
				GeneratePriceMods_PB9_R77632(wsProps, winProps, gaProps, winPMC, iUnit)
			End If


		End If


		' The second band starts just above the first band's cap, so the two calls can never both
		' run for one window.
		If (winProps.DV9_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			If (winProps.DV9_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
				GeneratePriceMods_PB9_R77633(wsProps, winProps, gaProps, winPMC, iUnit)
			End If


		End If


	End Sub

	''' <summary>
	''' Height split for the narrower band of R77307. A height of exactly 81.1875 goes to R77634 and
	''' anything greater goes to R77635. If the height input is not visible, neither call runs.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77632(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77634(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77635(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub

	''' <summary>
	''' Leaf for narrow width and low height. Jamb depths 5 3/8" or 5 1/2" price at 5003, and 6 5/8"
	''' or 7 1/4" price at 5111. Any other answer matches neither test and leaves the existing base
	''' price untouched.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77634(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		' The answer is compared as exact text including the inch mark, so a differently written
		' value such as 5.5 will not match.
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
			oldPrice = 0
			' Starting from 0 and adding the constant makes oldPrice equal to that constant, and
			' the same figure goes to both the container and the history call.
			oldPrice = oldPrice + 5003
			winPMC.SetPriceModValue("Base Price", oldPrice)
			' The entry carries the unit index, the price twice and the id 79203; every leaf in
			' this file uses a different id. The three -1 arguments, the "=" and False are the
			' same in every leaf.
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79203, oldPrice, False)
		End If

		' The two Ifs test disjoint strings, so at most one price is set per call.
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			oldPrice = 0
			oldPrice = oldPrice + 5111
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79204, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Leaf for narrow width and tall height (above 81.1875). It uses the same depth groups as
	''' R77634 but prices them at 8871 and 8979, with ids 79205 and 79206.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77635(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
			oldPrice = 0
			oldPrice = oldPrice + 8871
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79205, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			oldPrice = 0
			oldPrice = oldPrice + 8979
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79206, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Height split for the wider band (116.1875, 138.1875], using the same 81.1875 threshold as
	''' R77632.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77633(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77636(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77637(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub

	''' <summary>
	''' Leaf for the wide band and low height: 5356 for the two shallower depths and 5483 for the
	''' two deeper. Example: width 120, height 80 and answer 6 5/8" reach here through R77633 and
	''' set 5483.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77636(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
			oldPrice = 0
			oldPrice = oldPrice + 5356
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79207, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			oldPrice = 0
			oldPrice = oldPrice + 5483
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79208, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Leaf for the wide band and tall height, holding the largest amounts in the R77307 table:
	''' 9543 or 9670. Example: width 120, height 90 and answer 7 1/4" give 9670.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77637(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
			oldPrice = 0
			oldPrice = oldPrice + 9543
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79209, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			oldPrice = 0
			oldPrice = oldPrice + 9670
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 79210, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Dispatch on product type. iPType 24, 25 and 26 each route to their own subtree, and any
	''' other type sets no price here. The Ifs are independent, but iPType holds one value, so at
	''' most one call runs.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77289(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If winProps.iPType = 24 Then
			GeneratePriceMods_PB9_R77309(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If winProps.iPType = 25 Then
			GeneratePriceMods_PB9_R77310(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		If winProps.iPType = 26 Then
			GeneratePriceMods_PB9_R77311(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

	End Sub

	''' <summary>
	''' Width bands for iPType 24 are (0, 59.375], (59.375, 70.375], (70.375, 83.375] and (83.375,
	''' 94.25], each with an inclusive upper bound. Widths above 94.25 match no band and leave the
	''' base price unset by this path.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77309(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' This shared outer test excludes zero and negative widths and a hidden width input once
		' for all four bands.
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			If (winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
				GeneratePriceMods_PB9_R77384(wsProps, winProps, gaProps, winPMC, iUnit)
			End If


			' Each band's lower bound equals the previous band's upper bound under a strict test,
			' so an edge value such as 70.375 goes only to the lower band.
			If (winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
				If (winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
					GeneratePriceMods_PB9_R77385(wsProps, winProps, gaProps, winPMC, iUnit)
				End If


			End If


			If (winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
				If (winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
					GeneratePriceMods_PB9_R77386(wsProps, winProps, gaProps, winPMC, iUnit)
				End If


			End If


			If (winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
				If (winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
					GeneratePriceMods_PB9_R77387(wsProps, winProps, gaProps, winPMC, iUnit)
				End If


			End If


		End If


	End Sub

	''' <summary>
	''' Height split for the narrowest iPType 24 band, using the same 81.1875 threshold as the
	''' R77307 tree.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77384(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77391(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77392(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub

	''' <summary>
	''' Narrowest width and low height: 2874 or 2957 depending on the jamb depth group.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77391(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
			oldPrice = 0
			oldPrice = oldPrice + 2874
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78791, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			oldPrice = 0
			oldPrice = oldPrice + 2957
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78792, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Narrowest width and tall height: 4956 or 5054. Its history ids, 78789 and 78790, are lower
	''' than those of its low-height sibling R77391.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77392(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
			oldPrice = 0
			oldPrice = oldPrice + 4956
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78789, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			oldPrice = 0
			oldPrice = oldPrice + 5054
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78790, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Height split for the width band (59.375, 70.375].
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77385(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77638(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77639(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub

	''' <summary>
	''' Worked path: iPType 24, width 60, height 80 and answer 5 1/2" go through R77289, R77309 and
	''' R77385 to here and set 3092. The deeper depth answers set 3180.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77638(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		' The operands are listed in the reverse order of the other leaves, which does not change
		' the result because either string matches.
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 3092
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78795, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 3180
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78796, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Band (59.375, 70.375] with height above 81.1875: 5544 for the two shallower depths and 5642
	''' for the two deeper.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77639(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 5544
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78793, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 5642
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78794, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Height split for the width band (70.375, 83.375].
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77386(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77640(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77641(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub

	''' <summary>
	''' Band (70.375, 83.375] with low height: 3749 or 3847, with ids 78952 and 78953.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77640(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 3749
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78952, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 3847
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78953, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Same band with tall height: 6715 or 6813. Across the iPType 24 leaves, the deeper depth
	''' group adds between 83 and 98 over the shallower one.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77641(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim oldPrice As Single
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 6715
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78954, oldPrice, False)
		End If

		If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
			oldPrice = 0
			oldPrice = oldPrice + 6813
			winPMC.SetPriceModValue("Base Price", oldPrice)
			AddPricingHistory("Base Price", oldPrice, iUnit, -1, -1, -1, "=", 78955, oldPrice, False)
		End If


	End Sub

	''' <summary>
	''' Height split for the widest iPType 24 band, (83.375, 94.25]. Heights up to 81.1875 go to
	''' R77642 and taller ones go to R77643.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77387(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77642(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


		If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			GeneratePriceMods_PB9_R77643(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub

End Class
