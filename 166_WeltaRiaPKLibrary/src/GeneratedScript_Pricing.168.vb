' Sets a window's "Base Price" price mod from frame height, whether the sill is all PVC, and the
' base jamb depth answer, and logs each amount it sets to pricing history. Four gate methods each
' split on frame height into a lower-tier and an upper-tier leaf. The height cutoff is 81.1875, or
' 81.5 when the custom condition IsAllPVCSill holds, so a height between the two lands in the
' upper tier without a PVC sill and in the lower tier with one. The condition is evaluated at most
' once per window through the CFNotSet_IsAllPVCSill flag on winProps, and only after the
' visible-height test passes. Each leaf picks one of two fixed amounts by jamb depth pair, and a
' separate method routes on the operating panel answer to one of two further rule methods.
Option Strict Off
Option Explicit On

Imports WeltaRia.ClassLibrary
Imports WeltaRia.Interface
Imports WeltaRia.PKLibrary.NonCS_Pricing
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


	''' <summary>
	''' Gate for the R82073 (lower) and R82069 (upper) pair. Both tests require D24_FrameHeightFree
	''' to be visible. If it is hidden, neither leaf runs and Base Price is not touched here. The
	''' two tests are built so that at most one tier fires for a given height.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82058(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' First leg of the lower-tier test. A height of at most 81.1875 counts only when the sill
		' is not all PVC. When this height and visibility test fails, the sill condition is not
		' looked at in this leg.
		Dim blnCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			' IsAllPVCSill is cached on winProps. The NotSet flag is cleared right after the first
			' evaluation, so every later guarded check in this and the sibling gates reuses the
			' stored answer instead of calling CustomCondition again.
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		' Fallback leg that gives a PVC sill the looser 81.5 cutoff. Example: height 81.25 fails
		' the 81.1875 leg, passes 81.5 here, and reaches the lower tier only if IsAllPVCSill is
		' true.
		If Not blnCondition Then
			blnCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If blnCondition Then
			GeneratePriceMods_PB7_R82073(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' The upper-tier test mirrors the lower one with > so the tiers do not overlap. With
		' height 81.25 and no PVC sill, this leg passes through Not IsAllPVCSill. With a PVC sill,
		' both this leg and the 81.5 leg below fail, so only the lower tier ran.
		blnCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		If Not blnCondition Then
			' For a PVC sill the upper tier starts above 81.5. Example: height 82 with
			' IsAllPVCSill true fails the Not leg above and passes here. A height of exactly 81.5
			' with a PVC sill stays in the lower tier.
			blnCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If blnCondition Then
			GeneratePriceMods_PB7_R82069(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	''' <summary>
	''' Lower-tier leaf of R82058. Base Price is 4665 for a 5 1/2" or 5 3/8" jamb depth and 4780 for
	''' 6 5/8" or 7 1/4". Any other answer sets nothing and writes no history. The two Ifs test one
	''' answer string, so at most one matches.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82073(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			' The accumulator starts at zero and adds a single constant, so the amount passed on
			' equals that constant, here 4665. fltTotModAdjustment carries the same number into
			' the history call.
			fltTempPrice_3 = fltTempPrice_3 + 4665
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			' The history entry records the amount twice, the "=" operator and rule number 82049.
			' The wider jamb depth case below records 82077 instead.
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82049, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 4780
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82077, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Upper-tier leaf of R82058. It sets 6421 for the 5 1/2"/5 3/8" pair and 6556 for the 6 5/8"/7
	''' 1/4" pair, logged under 82065 and 82081 respectively.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82069(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			fltTempPrice_3 = fltTempPrice_3 + 6421
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82065, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 6556
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82081, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Same height and sill gate as R82058, routing to R82074 below the cutoff and R82070 above it.
	''' Because the IsAllPVCSill cache lives on winProps, a gate that already evaluated it for the
	''' same window means no further CustomCondition call here.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82062(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim blnCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		If Not blnCondition Then
			blnCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' Here blnCondition is true for height ≤ 81.1875 without a PVC sill, or height ≤ 81.5 with
		' one, provided the height field is visible.
		If blnCondition Then
			GeneratePriceMods_PB7_R82074(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		blnCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		If Not blnCondition Then
			blnCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' Here blnCondition is true for height > 81.1875 without a PVC sill, or height > 81.5 with
		' one. A hidden height field leaves both tiers skipped.
		If blnCondition Then
			GeneratePriceMods_PB7_R82070(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	''' <summary>
	''' Lower-tier leaf of R82062. It sets 5008 for the 5 1/2"/5 3/8" pair and 5128 for the 6 5/8"/7
	''' 1/4" pair, logged under 82078 and 82059.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82074(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			fltTempPrice_3 = fltTempPrice_3 + 5008
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82078, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 5128
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82059, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Upper-tier leaf of R82062. Example: height 81.25, no PVC sill and a 7 1/4" jamb reach this
	''' method and set Base Price to 7318 with history rule 82082. The narrower pair gives 7183
	''' under 82066.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82070(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			fltTempPrice_3 = fltTempPrice_3 + 7183
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82066, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 7318
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82082, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Gate routing to R82075 (lower) and R82071 (upper) by the same height and sill rules.
	''' Example: height 81.4 with a PVC sill makes the first leg false through Not True. The 81.5
	''' leg then holds and IsAllPVCSill is true, so R82075 runs.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82063(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim blnCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		If Not blnCondition Then
			blnCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If blnCondition Then
			GeneratePriceMods_PB7_R82075(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Continuing the 81.4 PVC-sill example: 81.4 > 81.1875 holds, but Not IsAllPVCSill is
		' false. The fallback 81.4 > 81.5 also fails, so R82071 is skipped and only one Base Price
		' is set.
		blnCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		If Not blnCondition Then
			blnCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If blnCondition Then
			GeneratePriceMods_PB7_R82071(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	''' <summary>
	''' Lower-tier leaf of R82063. It sets 6025 for the 5 1/2"/5 3/8" pair and 6159 for the 6 5/8"/7
	''' 1/4" pair, logged under 82079 and 82060.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82075(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			fltTempPrice_3 = fltTempPrice_3 + 6025
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82079, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 6159
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82060, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Upper-tier leaf of R82063. It sets 9452 for the 5 1/2"/5 3/8" pair and 9599 for the 6 5/8"/7
	''' 1/4" pair. These are the same amounts as R82072, but they are logged under 82067 and 82084,
	''' so the history shows which gate led here.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82071(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			fltTempPrice_3 = fltTempPrice_3 + 9452
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82067, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 9599
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82084, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Gate routing to R82076 (lower) and R82072 (upper), with the same cutoffs of 81.1875, or 81.5
	''' for an all-PVC sill.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82064(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim blnCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		If Not blnCondition Then
			blnCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If blnCondition Then
			GeneratePriceMods_PB7_R82076(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		blnCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If blnCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
			End If
			blnCondition = Not (winProps.CF_IsAllPVCSill)
		End If
		If Not blnCondition Then
			blnCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
			If blnCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
				End If
				blnCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' The upper tier runs only when the lower-tier test above was false for the same height
		' and sill answer. A visible height always selects exactly one of R82076 or R82072.
		If blnCondition Then
			GeneratePriceMods_PB7_R82072(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	''' <summary>
	''' Lower-tier leaf of R82064. It sets 6605 for the 5 1/2"/5 3/8" pair and 6740 for the 6 5/8"/7
	''' 1/4" pair, logged under 82080 and 82061.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82076(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			fltTempPrice_3 = fltTempPrice_3 + 6605
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82080, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 6740
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82061, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Upper-tier leaf of R82064. It sets 9452 or 9599 by jamb depth pair, logged under 82068 and
	''' 82083.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82072(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_3 As Single = 0.0F
			fltTempPrice_3 = fltTempPrice_3 + 9452
			fltTotModAdjustment = fltTempPrice_3
			winPMC.SetPriceModValue("Base Price", fltTempPrice_3)
			AddPricingHistory("Base Price", fltTempPrice_3, iUnit, -1, -1, -1, "=", 82068, fltTotModAdjustment, False)
		End If
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			Dim fltTotModAdjustment As Single = 0.0F
			Dim fltTempPrice_4 As Single = 0.0F
			fltTempPrice_4 = fltTempPrice_4 + 9599
			fltTotModAdjustment = fltTempPrice_4
			winPMC.SetPriceModValue("Base Price", fltTempPrice_4)
			AddPricingHistory("Base Price", fltTempPrice_4, iUnit, -1, -1, -1, "=", 82083, fltTotModAdjustment, False)
		End If
	End Sub
	''' <summary>
	''' Dispatch on the operating panel answer. VB's AndAlso binds tighter than OrElse, so each
	''' answer comparison is paired with its own visibility check of
	''' Q32_UnitType_OperatingPanelExteriorView. When that question is hidden, neither call runs.
	''' </summary>
	<JitInPKCaching()> _
		Private Sub GeneratePriceMods_PB7_R82056(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Any of the three answers for left and right panels, or a single left or right operating
		' panel, leads to R82086.
		If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
			GeneratePriceMods_PB7_R82086(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Either center-panel answer leads to R82087. A single answer string is compared
		' throughout, so at most one of the two calls fires, and any other answer triggers
		' neither.
		If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
			GeneratePriceMods_PB7_R82087(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub


End Class
