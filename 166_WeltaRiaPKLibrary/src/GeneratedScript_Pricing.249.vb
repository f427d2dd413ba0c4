' Picks a fixed base price for a window by walking a tree of rule methods. Dispatchers test frame
' width, frame height, door model or iPType and call deeper methods. Leaf methods map the base
' jamb depth answer to a constant, write it to winPMC under "Base Price" and log the same amount
' through AddPricingHistory with an id unique to that branch. The height dispatchers share a
' lazily filled IsAllPVCSill flag on winProps, so the custom condition is evaluated on first need
' and then reused. The height cut-off moves from 81.188 to 81.5 when that condition holds.
Option Strict Off
Option Explicit On

Imports PK.ModifierClasses.ProductModifiers

Imports WeltaRia.Interface
Imports WeltaRia.Interface.Command
Imports WeltaRia.Interface.Method
Imports WeltaRia.Interface.Command.Visual
Imports WeltaRia.Interface.DataAccess

Imports WeltaRia.ClassLibraryCore.EnterpriseServices
Imports WeltaRia.ClassLibraryCore.EnterpriseServices.Utilities

Imports WeltaRia.ClassLibrary1.LicenseSecurity

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

	''' <summary>
	''' Runs at most one of R82741 and R82742 based on frame height. Neither runs when
	''' D3_FrameHeightFree is not visible. When the field is visible, the two tests below are
	''' complements of each other, so an ordinary height value selects exactly one call.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77551(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Together with the If Not block that follows, this computes (height <= 81.188 and not
		' IsAllPVCSill) or (height <= 81.5 and IsAllPVCSill), with both halves requiring a visible
		' height field. AndAlso skips IsVisible and the sill lookup when the height test already
		' fails.
		Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			' CFNotSet_IsAllPVCSill marks the flag as not yet computed. CustomCondition is called
			' only while the marker is True; after that, CF_IsAllPVCSill is read as stored, and a
			' stale value stays in use until something sets the marker back to True.
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			' Under the 81.188 limit a non-PVC sill passes here. A PVC sill turns bCondition False
			' and falls through to the 81.5 test below.
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		' Reached when the height is above 81.188, the field is hidden, or the sill is all PVC.
		' Example: height 81.3 with IsAllPVCSill True fails the first test, passes 81.3 <= 81.5
		' here and calls R82741; the same height with IsAllPVCSill False ends False and is left
		' for R82742.
		If Not bCondition Then
			bCondition = winProps.DV3_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB9_R82741(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Mirror image of the first test: (height > 81.188 and not IsAllPVCSill) or (height > 81.5
		' and IsAllPVCSill). The cached flag is reused if an earlier test already filled it; a
		' height above 81.5 skips every earlier lookup, so the first call can happen here.
		bCondition = winProps.DV3_FrameHeightValue > 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			' Example: height 82 with a PVC sill fails Not f above, then passes 82 > 81.5 here and
			' selects R82742.
			bCondition = winProps.DV3_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB9_R82742(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Leaf for R77551's lower-height branch, turning the base jamb depth answer into a fixed base
	''' price. If the answer is none of the four listed texts, neither branch runs and nothing is
	''' written to winPMC or the history.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82741(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		' The answer must equal the text including the inch mark. The doubled quote is VB's escape
		' for a single quote character inside a string literal.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			' Adding to a fresh zero leaves total_PBA equal to the constant, here 6052.
			total_PBA = total_PBA + 6052

			' mult_PBA goes to AddPricingHistory as its own argument; with no factor applied it
			' carries the same 6052.
			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			' The history row repeats the price with iUnit, the "=" marker and id 78444. Each
			' branch in this file passes its own id, so the row identifies which branch set the
			' price.
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78444, mult_PBA, False)

		End If


		' The two answer pairs share no text, so at most one branch of this method runs per call.
		' For 7 1/4 or 6 5/8 the base price is 6245, with id 78446.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 6245

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78446, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Leaf for R77551's upper-height branch, with the same shape as R82741: 9386 for the 5 3/8 and
	''' 5 1/2 answers (id 78445), and 9580 for 6 5/8 and 7 1/4 (id 78447).
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82742(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 9386

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78445, mult_PBA, False)

		End If


		If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 9580

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78447, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Same height and sill logic as R77551; only the targets differ, with the lower branch going
	''' to R82743 and the upper branch to R82744.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77552(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' A hidden D3_FrameHeightFree makes every test in this method False, so neither R82743 nor
		' R82744 runs and no base price is set here.
		Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = winProps.DV3_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' Example: a height of exactly 81.188 passes the first test with a non-PVC sill, since the
		' comparison is <=, and calls R82743.
		If bCondition Then
			GeneratePriceMods_PB9_R82743(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Example: height 81.4 with a non-PVC sill gives 81.4 > 81.188 and Not False, so R82744
		' runs. With a PVC sill, the height would need to be above 81.5.
		bCondition = winProps.DV3_FrameHeightValue > 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = winProps.DV3_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB9_R82744(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Leaf for R77552's lower branch: 6696 for a 5 3/8 or 5 1/2 answer (id 78452), and 6936 for 6
	''' 5/8 or 7 1/4 (id 78454).
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82743(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 6696

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78452, mult_PBA, False)

		End If


		' Same two answers as the other leaves, listed in the other order; with OrElse the order
		' does not change the result.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 6936

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78454, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Leaf for R77552's upper branch: 10334 (id 78453) or 10574 (id 78455), chosen by jamb depth
	''' answer in the same way.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82744(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 10334

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78453, mult_PBA, False)

		End If


		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 10574

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78455, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Dispatches on frame width. Widths in (0, 116.1875] go to R77476 and widths in (116.1875,
	''' 138.1875] go to R77477. A width of zero or less, or above 138.1875, matches neither range,
	''' and this method sets nothing.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77244(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV9_FrameWidthValue <= 116.1875! AndAlso winProps.DV9_FrameWidthValue > 0.0! Then
			GeneratePriceMods_PB9_R77476(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Example: width 120 fails 120 <= 116.1875 above and passes here, so R77477 prices it. A
		' width of exactly 116.1875 belongs to the first range.
		If winProps.DV9_FrameWidthValue > 116.1875! AndAlso winProps.DV9_FrameWidthValue <= 138.1875! Then
			GeneratePriceMods_PB9_R77477(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Height dispatcher for the lower width range, with the same logic as R77551 and targets
	''' R82745 and R82746.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77476(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The IsAllPVCSill flag filled here lives on winProps, so any later dispatcher given the
		' same winProps reads the stored value instead of calling CustomCondition.
		Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = winProps.DV3_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' Example: height 80 with a PVC sill passes 80 <= 81.188, but Not True is False. The
		' fallback 80 <= 81.5 combined with True gives True, so R82745 runs.
		If bCondition Then
			GeneratePriceMods_PB9_R82745(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		bCondition = winProps.DV3_FrameHeightValue > 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = winProps.DV3_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB9_R82746(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Lower-height leaf for the lower width range: 6858 (id 78461) or 7051 (id 78463).
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82745(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 6858

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78461, mult_PBA, False)

		End If


		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 7051

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78463, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Upper-height leaf for the lower width range: 13201 (id 78462) or 13348 (id 78464).
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82746(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 13201

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78462, mult_PBA, False)

		End If


		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 13348

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78464, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Height dispatcher for the upper width range, with targets R82747 and R82748 and the same
	''' 81.188 and 81.5 cut-offs.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77477(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = winProps.DV3_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB9_R82747(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Example: height 81.5 with a PVC sill gives 81.5 > 81.188 but Not True is False, and 81.5
		' > 81.5 fails, so R82748 is skipped. The first test already sent this case to R82747.
		bCondition = winProps.DV3_FrameHeightValue > 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = winProps.DV3_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB9_R82748(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Lower-height leaf for the upper width range: 7335 (id 78465) or 7575 (id 78467).
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82747(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 7335

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78465, mult_PBA, False)

		End If


		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 7575

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78467, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Upper-height leaf for the upper width range: 11356 (id 78466) or 11596 (id 78468).
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R82748(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 11356

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78466, mult_PBA, False)

		End If


		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 11596

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78468, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Sets the base price to 999998 with history id 78016, regardless of any answer on winProps.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77165(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim mult_PBA, total_PBA, base_PBA As Single
		' If True makes the block unconditional while keeping the same shape as the guarded
		' leaves.
		If True Then
			base_PBA = 0
			total_PBA = 0
			total_PBA = total_PBA + 999998

			mult_PBA = total_PBA
			winPMC.SetPriceModValue("Base Price", total_PBA)
			' The constant flows unchanged into both winPMC and the history, with mult_PBA equal
			' to it as in the other leaves.
			AddPricingHistory("Base Price", total_PBA, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78016, mult_PBA, False)

		End If


	End Sub

	''' <summary>
	''' Dispatches on door model. The two tests are negations of each other by De Morgan's law, so
	''' exactly one of R77220 and R77221 runs.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77054(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Any other answer, including an empty one, goes to R77220.
		If winProps.QV20_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Round Top" Then
			GeneratePriceMods_PB9_R77220(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.QV20_Garden_DoorModelAnswer = "Round Top" OrElse winProps.QV20_Garden_DoorModelAnswer = "Cambered Top" Then
			GeneratePriceMods_PB9_R77221(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Dispatches on iPType: 27 goes to R77140 and every other value to R77139, so one of the two
	''' always runs.
	''' </summary>
	<JitInPKCaching>
	Private Sub GeneratePriceMods_PB9_R77220(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.iPType <> 27 Then
			GeneratePriceMods_PB9_R77139(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iPType = 27 Then
			GeneratePriceMods_PB9_R77140(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
End Class
