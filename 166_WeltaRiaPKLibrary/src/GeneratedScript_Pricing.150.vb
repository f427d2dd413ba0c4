#If TARGET_DB <> "INFORMIX" Then
Imports System.Data.SqlClient
#Else
Imports IfxTypes
Imports IBM.Data.Informix
#End If

Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataServices.PerformanceTimer
Imports ZALDETIA.ProductLibrary
Imports ZALDETIA.ProductLibrary.ConstantsManager
Imports WeltaRia
Imports ZALDETIA.ProductLibrary.CommonCode

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region " GeneratePriceMods - R49787 "
	''' <summary>
	''' Chooses one of two base-price formulas by frame height. Where the split falls depends on the
	''' sill. An all-PVC sill stays in the lower band up to 81.5, and any other sill only up to
	''' 81.1875 (81 3/16). Both limits are exact in Single, so a height right on a limit is not
	''' rounded to the other side. When the height field is not visible, neither formula runs and
	''' this rule sets no base price.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65342(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean
		' First lower-band case: a height of at most 81.1875 qualifies only when the sill is not
		' all-PVC.
		bCondition = (winProps.DV24_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			' The custom condition is evaluated at most once per window and kept on winProps. The
			' flag is cleared after the first call, so every later check reuses the stored result,
			' here and in any other rule run on the same winProps. It is only requested once a
			' height test has passed.
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		' An all-PVC sill at or below 81.1875 also comes here, because the line above turned the
		' condition false. It then meets the 81.5 limit and still ends up in the lower band.
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' Example: at a height of 81.3, an all-PVC sill takes this lower formula, while any other
		' sill skips it and takes the upper formula below.
		If bCondition Then
			GeneratePriceMods_PB7_R75150(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' For a visible height, the upper band is the exact complement of the lower one, so
		' exactly one of the two formulas runs. Other sills go above 81.1875, and all-PVC sills go
		' above 81.5.
		bCondition = (winProps.DV24_FrameHeightValue > 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		' This mirrors the fallback above. An all-PVC sill between 81.1875 and 81.5 ends here with
		' a false condition, so it is not priced by both formulas.
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R75151(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

#Region " GeneratePriceMods Formulas - R49787 "
	''' <summary>
	''' Base price for the lower height band, chosen by jamb depth. The answer must match one of the
	''' four quoted strings exactly, inch mark included. Any other answer leaves the base price
	''' unset and writes no history entry. No rounding or increments are applied, so the value
	''' before and after in the history entry is always the same constant.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75150(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		' 5 1/2 and 5 3/8 share one price. Each branch passes its own number to the history, so
		' entries from the two depth branches can be told apart.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 7955.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75149, prevPriceMod, False)
		End If
		' This cannot run together with the branch above, because the answer equals at most one of
		' the strings. The deeper pair costs 147 more: 8102 against 7955.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 8102.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75148, prevPriceMod, False)
		End If
	End Sub

	''' <summary>
	''' Base price for the upper height band. It uses the same depth matching as
	''' GeneratePriceMods_PB7_R75150: 12493 against 12640, again 147 apart. For the shallow pair,
	''' the upper band costs 4538 more than the lower one (12493 - 7955).
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75151(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 12493.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65340, prevPriceMod, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 12640.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65339, prevPriceMod, False)
		End If
	End Sub

#End Region	'GeneratePriceMods Formulas - R49787

#End Region	'GeneratePriceMods - R49787

#Region " GeneratePriceMods - R49788 "
	''' <summary>
	''' The same height and sill banding as GeneratePriceMods_PB7_R65342, leading to
	''' GeneratePriceMods_PB7_R75154 below the split and GeneratePriceMods_PB7_R75155 above it.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65347(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean
		bCondition = (winProps.DV24_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			' This shares the cached sill condition, so the check costs nothing if an earlier rule
			' on this window already asked for it.
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R75154(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		bCondition = (winProps.DV24_FrameHeightValue > 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R75155(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

#Region " GeneratePriceMods Formulas - R49788 "
	''' <summary>
	''' Lower height band, priced by jamb depth with exact string matching: 9212 for the shallow
	''' pair and 9359 for the deeper pair. Unmatched answers set nothing.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75154(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 9212.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75153, prevPriceMod, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 9359.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75152, prevPriceMod, False)
		End If
	End Sub

	''' <summary>
	''' Upper height band: 14455 against 14570. Here the deeper pair is only 115 more, not 147.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75155(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 14455.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65346, prevPriceMod, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 14570.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65345, prevPriceMod, False)
		End If
	End Sub

#End Region	'GeneratePriceMods Formulas - R49788

#End Region	'GeneratePriceMods - R49788

#Region " GeneratePriceMods - R49789 "
	''' <summary>
	''' The same height and sill banding as GeneratePriceMods_PB7_R65342, leading to
	''' GeneratePriceMods_PB7_R75158 and GeneratePriceMods_PB7_R75159.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65350(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean
		bCondition = (winProps.DV24_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R75158(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		bCondition = (winProps.DV24_FrameHeightValue > 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R75159(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

#Region " GeneratePriceMods Formulas - R49789 "
	''' <summary>
	''' Lower height band: 10229 for the shallow pair and 10403 for the deeper pair, a difference of
	''' 174.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75158(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 10229.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75157, prevPriceMod, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 10403.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75156, prevPriceMod, False)
		End If
	End Sub

	''' <summary>
	''' Upper height band: 15959 against 16133, also 174 apart.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75159(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 15959.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65349, prevPriceMod, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 16133.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65348, prevPriceMod, False)
		End If
	End Sub

#End Region	'GeneratePriceMods Formulas - R49789

#End Region	'GeneratePriceMods - R49789

#Region " GeneratePriceMods - R49790 "
	''' <summary>
	''' Splits by frame width before the height banding runs. A width above 0 and up to 116.1875
	''' (116 3/16) goes to GeneratePriceMods_PB7_R65354. A width above that and up to 138.1875 (138
	''' 3/16) goes to GeneratePriceMods_PB7_R65357. A width of zero or less, above 138.1875, or in a
	''' hidden width field prices nothing here.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65353(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If ((winProps.DV5_FrameWidthValue > 0.0F) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue <= 116.1875F) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			GeneratePriceMods_PB7_R65354(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' The lower limit is strict and the upper one inclusive, so exactly 116.1875 belongs only
		' to the first band, and the two calls never both run.
		If ((winProps.DV5_FrameWidthValue <= 138.1875F) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue > 116.1875F) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			GeneratePriceMods_PB7_R65357(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

#Region " GeneratePriceMods Formulas - R49790 "
	''' <summary>
	''' Height and sill banding for the narrower width band, the same as
	''' GeneratePriceMods_PB7_R65342. For a visible height exactly one of
	''' GeneratePriceMods_PB7_R75162 and GeneratePriceMods_PB7_R75163 runs.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65354(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean
		bCondition = (winProps.DV24_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			' An all-PVC sill is excluded here only to be taken back in by the 81.5 test below.
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R75162(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		bCondition = (winProps.DV24_FrameHeightValue > 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R75163(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Lower height band for the narrower widths: 10366 for the shallow pair and 10513 for the
	''' deeper pair. Jamb depth answers outside the four strings leave the base price unset.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75162(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 10366.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75161, prevPriceMod, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 10513.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75160, prevPriceMod, False)
		End If
	End Sub

	''' <summary>
	''' Upper height band for the narrower widths: 15621 against 15768, 147 apart, the same step as
	''' the lower band.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75163(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim curPriceMod As Single	'Temporary record for updating Pricing History
		Dim prevPriceMod As Single	'Temporary record for updating Pricing History
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 15621.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65352, prevPriceMod, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			'Initialize pricing mods
			curPriceMod = 0
			'Add to pricemod
			curPriceMod = (curPriceMod + 15768.0F)
			'Price Mod statement before rounding and adding increments to curPriceMod
			prevPriceMod = curPriceMod
			'Set final PriceMod
			winPMC.SetPriceModValue("Base Price", curPriceMod)
			'Update pricing history list
			AddPricingHistory("Base Price", curPriceMod, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65351, prevPriceMod, False)
		End If
	End Sub

#End Region	'GeneratePriceMods Formulas - R49790

#End Region	'GeneratePriceMods - R49790

End Class
