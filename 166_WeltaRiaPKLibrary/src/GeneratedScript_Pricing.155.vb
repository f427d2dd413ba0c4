Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports WeltaRia.PKCoreLibrary


Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing


#Region "Generated Price Mods"
	''' <summary>
	''' Sets Base Price from the jamb depth answer alone: 4827 for 5 3/8" or 5 1/2", and 4942 for 6
	''' 5/8" or 7 1/4". The two answer pairs share no value, so at most one rule fires. Answers are
	''' compared as exact strings, inch mark included. Any other value, empty included, leaves Base
	''' Price and the history unchanged.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65207(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The price constants are whole numbers far below 2^24, so the Double literals narrow to
		' Single under Option Strict Off without losing anything.
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			'Logic Group:  Cond - Constant
			fRuleTotal = 0.0F
			' The total was reset just above, so this sets Base Price to the constant rather than
			' adding to any earlier amount.
			fRuleTotal += 4827.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			' The subtotal equals the total because the rule has a single step. The number passed
			' differs in every branch, so each history entry can be traced to the rule that wrote
			' it.
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 63989, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			'Logic Group:  Cond - Constant
			fRuleTotal = 0.0F
			fRuleTotal += 4942.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65196, fRuleSubtotal, False)

		End If


	End Sub
	''' <summary>
	''' Same jamb depth split as R65207, with 6559 for the shallow pair and 6693 for the deep pair.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65206(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (6559.04)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (6559.04)
			fRuleTotal = 0.0F
			fRuleTotal += 6559.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65205, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			'Logic Group:  Cond - Constant
			fRuleTotal = 0.0F
			fRuleTotal += 6693.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65204, fRuleSubtotal, False)

		End If


	End Sub
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65195(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Chooses between two secondary tables by frame height, with a cutoff that depends on the
		' sill. Without an all-PVC sill the short table covers heights up to 81.1875; with one it
		' covers heights up to 81.5. For example, a height of 81.25 goes to the tall table
		' (R65210) without an all-PVC sill and to the short table (R65211) with one. If the height
		' field is not visible, neither table runs and Base Price is not set here.
		Dim bRuleMatch As Boolean = False

		'First Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
		' The sill check runs only after the height test passes, so CustomCondition is never
		' called for a hidden height.
		If bRuleMatch Then
			If winProps.CFNotSet_IsAllPVCSill Then
				' IsAllPVCSill is evaluated at most once per unit. The result is stored on
				' winProps and the NotSet flag is cleared, so later tests here and in the other
				' height dispatchers reuse it. The value is stored before the flag is cleared, so
				' if CustomCondition throws, the flag stays set and the next test calls it again.
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			' Under the lower cutoff only units without an all-PVC sill match. An all-PVC unit at
			' this height falls through to the 81.5 test below.
			bRuleMatch = Not winProps.CF_IsAllPVCSill
		End If
		' Reached when the height is above 81.1875 or the sill is all-PVC. This second test gives
		' all-PVC sills the extra room up to 81.5.
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bRuleMatch Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bRuleMatch = winProps.CF_IsAllPVCSill
			End If
		End If
		' The two rules run one after the other rather than as If/Else. This works only because
		' their height conditions are complementary: for a visible height exactly one secondary
		' table runs. If the cutoffs change, they must stay mirrored across both rules. Otherwise
		' a unit could get no base price, or have the first price overwritten by the second.
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65211(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		'Second Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
		' Mirror of the first rule: above 81.1875 for other sills, above 81.5 for all-PVC sills.
		If bRuleMatch Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bRuleMatch = Not winProps.CF_IsAllPVCSill
		End If
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bRuleMatch Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bRuleMatch = winProps.CF_IsAllPVCSill
			End If
		End If
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65210(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub
	''' <summary>
	''' Short-height table for R65195: 5182 for 5 1/2" or 5 3/8", and 5302 for 7 1/4" or 6 5/8".
	''' Answers outside these four leave Base Price unset.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65211(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (5182.03)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (5182.03)
			fRuleTotal = 0.0F
			fRuleTotal += 5182.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 63990, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (5301.59)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (5301.59)
			fRuleTotal = 0.0F
			fRuleTotal += 5302.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65197, fRuleSubtotal, False)

		End If


	End Sub
	''' <summary>
	''' Tall-height table for R65195: 7323 and 7458 for the same jamb depth pairs.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65210(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'Logic Group:  Cond - Constant
			fRuleTotal = 0.0F
			fRuleTotal += 7323.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65209, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'Logic Group:  Cond - Constant
			fRuleTotal = 0.0F
			fRuleTotal += 7458.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65208, fRuleSubtotal, False)

		End If


	End Sub
	''' <summary>
	''' Same height and sill dispatch as R65195, feeding R65793 below the cutoff and R65795 above
	''' it. The cutoffs are repeated literally in each dispatcher, so changing one does not carry
	''' over to the others.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65200(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bRuleMatch As Boolean = False

		'First Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bRuleMatch Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bRuleMatch = Not winProps.CF_IsAllPVCSill
		End If
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bRuleMatch Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bRuleMatch = winProps.CF_IsAllPVCSill
			End If
		End If
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65793(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		'Second Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bRuleMatch Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bRuleMatch = Not winProps.CF_IsAllPVCSill
		End If
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bRuleMatch Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bRuleMatch = winProps.CF_IsAllPVCSill
			End If
		End If
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65795(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub
	''' <summary>
	''' Short-height table for R65200: 6252 for the shallow pair and 6387 for the deep pair.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65793(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (6252.03)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (6252.03)
			fRuleTotal = 0.0F
			fRuleTotal += 6252.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65792, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (6387.02)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (6387.02)
			fRuleTotal = 0.0F
			fRuleTotal += 6387.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65791, fRuleSubtotal, False)

		End If


	End Sub
	''' <summary>
	''' Tall-height table for R65200: 9665 and 9812. R65214 has the same prices but logs different
	''' numbers, so merging the two tables would change the pricing history.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65795(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (9665.37)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (9665.37)
			fRuleTotal = 0.0F
			fRuleTotal += 9665.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65199, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (9812.24)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (9812.24)
			fRuleTotal = 0.0F
			fRuleTotal += 9812.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65198, fRuleSubtotal, False)

		End If


	End Sub
	''' <summary>
	''' Same dispatch again, feeding R65215 below the cutoff and R65214 above it.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65203(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bRuleMatch As Boolean = False

		'First Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bRuleMatch Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bRuleMatch = Not winProps.CF_IsAllPVCSill
		End If
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bRuleMatch Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bRuleMatch = winProps.CF_IsAllPVCSill
			End If
		End If
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65215(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		'Second Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bRuleMatch Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bRuleMatch = Not winProps.CF_IsAllPVCSill
		End If
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bRuleMatch Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bRuleMatch = winProps.CF_IsAllPVCSill
			End If
		End If
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65214(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub
	''' <summary>
	''' Short-height table for R65203: 6865 for the shallow pair and 7000 for the deep pair.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65215(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (6864.72)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (6864.72)
			fRuleTotal = 0.0F
			fRuleTotal += 6865.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65202, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (7000)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (7000)
			fRuleTotal = 0.0F
			fRuleTotal += 7000.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65201, fRuleSubtotal, False)

		End If


	End Sub
	''' <summary>
	''' Tall-height table for R65203. Its prices match R65795, but the history numbers differ.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65214(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fRuleTotal As Single = 0.0F
		Dim fRuleSubtotal As Single = 0.0F

		'First Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (9665.37)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (9665.37)
			fRuleTotal = 0.0F
			fRuleTotal += 9665.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65213, fRuleSubtotal, False)

		End If

		'Second Rule
		'Logic Group:  Cond - Constant
		'Message: = Base Price [SqFt] (9812.24)
		If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
			'Logic Group:  Cond - Constant
			'Message: = Base Price [SqFt] (9812.24)
			fRuleTotal = 0.0F
			fRuleTotal += 9812.0
			fRuleSubtotal = fRuleTotal
			winPMC.SetPriceModValue("Base Price", fRuleTotal)
			AddPricingHistory("Base Price", fRuleTotal, iUnit, -1, -1, -1, "=", 65212, fRuleSubtotal, False)

		End If


	End Sub
	''' <summary>
	''' Routes by operating panel layout. The three side-operating answers go to the width bands in
	''' R65219, and the two center-panel answers go to R65232. Matching is exact on the full answer
	''' text, including the "(Exterior View 3LITE)" suffix, so any other wording or a hidden
	''' question prices nothing further here.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65218(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bRuleMatch As Boolean = False

		'First Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)
		End If
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)
		End If
		' The two answer groups share no value, so at most one secondary rule runs.
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65219(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		'Second Rule
		'Logic Group:  Cond - Condition
		'Message: .
		bRuleMatch = winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)
		If Not bRuleMatch Then
			'Logic Group:  Cond - Condition
			'Message: .
			bRuleMatch = winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)
		End If
		If bRuleMatch Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65232(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub
	''' <summary>
	''' Picks one table by frame width from four bands, each with an inclusive upper bound: (0,
	''' 85.9375], (85.9375, 102.4375], (102.4375, 121.9375] and (121.9375, 138.25]. A width of
	''' exactly 102.4375 takes the second band, while 102.5 takes the third. Widths of zero or less,
	''' widths above 138.25, or a hidden width field match no band and add nothing.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65219(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As [WindowInfo_PB7], ByVal gaProps As [GrilleAppInfo_PB7], ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		'First Rule
		'Logic Group:  Cond - Condition
		'Message: .
		If winProps.DV5_FrameWidthValue <= 85.9375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65220(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		'Second Rule
		'Logic Group:  Cond - Condition
		'Message: .
		If winProps.DV5_FrameWidthValue > 85.9375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 102.4375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65223(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		'Third Rule
		'Logic Group:  Cond - Condition
		'Message: .
		If winProps.DV5_FrameWidthValue > 102.4375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 121.9375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65224(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		'Fourth Rule
		'Logic Group:  Cond - Condition
		'Message: .
		If winProps.DV5_FrameWidthValue > 121.9375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 138.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
			'Logic Group:  Then - Add Secondary Rule
			'Message: .
			GeneratePriceMods_PB7_R65229(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub
#End Region


End Class
