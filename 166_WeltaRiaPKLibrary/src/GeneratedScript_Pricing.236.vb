' Sets a window's "Base Price" modifier from a lookup keyed on frame width, frame height, whether
' the sill counts as all-PVC, and the base jamb depth answer. A width dispatcher picks one of two
' height dispatchers. Each height dispatcher picks one of two leaf methods. Each leaf writes a
' fixed price into the PriceModContainer and logs the same figure with AddPricingHistory. The
' all-PVC-sill test runs at most once per WindowInfo_PB9: the first check that needs it stores the
' result in CF_IsAllPVCSill and clears CFNotSet_IsAllPVCSill, and later checks read the stored
' flag.
Imports System.Math
Imports WeltaRia.CoreObjects.Pricing.Interface
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing


#Region "GPM GeneratedPriceMods_PB9 Methods"
	''' <summary>
	''' Leaf lookup on the base jamb depth answer: 5 3/8" or 5 1/2" gives 5473, and 6 5/8" or 7 1/4"
	''' gives 5667. Any other answer sets no Base Price and adds no history entry.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82632(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			' Starting at zero and adding one constant makes the price equal that constant.
			' fCalculatedPrice copies it, so the history call receives the same figure in both
			' price arguments.
			fCurrentPrice += 5473.0F
			fCalculatedPrice = fCurrentPrice
			' The container is written before the history entry is added. Each branch passes its
			' own integer to AddPricingHistory, so the two outcomes leave distinct entries.
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78384, fCalculatedPrice, False)
		End If
		' This is a separate If rather than an ElseIf. It still writes at most once, because the
		' answer string cannot equal a value from both groups.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 5667.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78386, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Height dispatcher. With the frame height field visible, exactly one of R82637 (lower band)
	''' or R82638 (higher band) runs. The cutoff is 81.188 when the sill is not all-PVC and 81.5
	''' when it is. For example, a height of 81.3 goes to R82637 with an all-PVC sill and to R82638
	''' without one. When the height field is not visible, no leaf runs and the sill condition is
	''' never evaluated.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77535(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			' Lazy evaluation: CustomCondition is called only while CFNotSet_IsAllPVCSill is True.
			' The flag is then cleared, so every later sill check in this file on the same
			' winProps reuses the stored answer instead of evaluating the condition again.
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			' A non-PVC sill at or below 81.188 jumps to the lower-band call now. An all-PVC sill
			' falls through to the 81.5 test.
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd2
			End If
		End If
		' Only an all-PVC sill jumps from here. A non-PVC height between 81.188 and 81.5 fails
		' this test and is instead caught by the higher-band tests below.
		If ((winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd2
			End If
		End If
		' No lower-band match, so the call is skipped, but the higher-band tests still run.
		GoTo ExprEnd3
ExprEnd2:
		Call GeneratePriceMods_PB9_R82637(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd3:
		' These tests mirror the ones above with > in place of <=, so the bands are complementary.
		' A non-PVC sill is in the higher band above 81.188, an all-PVC sill above 81.5, and no
		' height reaches both leaves.
		If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd6
			End If
		End If
		If ((winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd6
			End If
		End If
		' Neither higher-band test matched, so the method ends with no second price write.
		GoTo ExprEnd7
ExprEnd6:
		Call GeneratePriceMods_PB9_R82638(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd7:
	End Sub
	''' <summary>
	''' Lower-height leaf reached from R77535. It sets 4557 for a 5 3/8" or 5 1/2" jamb depth, 4751
	''' for 6 5/8" or 7 1/4", and nothing for any other answer.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82637(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 4557.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78391, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 4751.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78393, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Higher-height leaf reached from R77535. It sets 6338 or 6532 for the same two jamb depth
	''' groups, which is 1781 above R82637 in each group.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82638(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 6338.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78392, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 6532.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78394, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Uses the same height and sill split as R77535, with the same 81.188 and 81.5 cutoffs and the
	''' same shared, lazily evaluated sill flag. Note the call order: the lower band goes to R82640
	''' and the higher band to R82639.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77536(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd2
			End If
		End If
		If ((winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd2
			End If
		End If
		GoTo ExprEnd3
ExprEnd2:
		' Lower band: a height at or below 81.188 with a non-PVC sill, or at or below 81.5 with an
		' all-PVC sill.
		Call GeneratePriceMods_PB9_R82640(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd3:
		If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd6
			End If
		End If
		If ((winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd6
			End If
		End If
		GoTo ExprEnd7
ExprEnd6:
		' Higher band: a height above 81.188 with a non-PVC sill, or above 81.5 with an all-PVC
		' sill.
		Call GeneratePriceMods_PB9_R82639(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd7:
	End Sub
	''' <summary>
	''' Lower-height leaf for R77536. It sets 5081 for the 5 3/8"/5 1/2" group, 5321 for the 6
	''' 5/8"/7 1/4" group, and leaves the price unset otherwise.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82640(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 5081.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78395, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 5321.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78397, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Higher-height leaf for R77536. It sets 7470 or 7710 for the two jamb depth groups, 2389
	''' above R82640 in each.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82639(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 7470.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78396, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 7710.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78398, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Width dispatcher. A visible frame width in (0, 116.1875] goes to R77467, and one in
	''' (116.1875, 138.1875] goes to R77468. A width of zero or less, above 138.1875, or in a hidden
	''' field sets no price here. For example, 116.1875 itself goes to R77467 and 116.2 goes to
	''' R77468.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77158(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		' Both halves repeat the same IsVisible test. The condition is an open-below, closed-above
		' range on the width.
		If ((winProps.DV9_FrameWidthValue <= 116.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso ((winProps.DV9_FrameWidthValue > 0.0F) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GoTo ExprEnd2
		End If
		GoTo ExprEnd3
ExprEnd2:
		Call GeneratePriceMods_PB9_R77467(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd3:
		' This range starts with > on the same 116.1875 boundary the first range ends on with <=,
		' so no width calls both height dispatchers.
		If ((winProps.DV9_FrameWidthValue > 116.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso ((winProps.DV9_FrameWidthValue <= 138.1875F) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GoTo ExprEnd6
		End If
		GoTo ExprEnd7
ExprEnd6:
		Call GeneratePriceMods_PB9_R77468(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd7:
	End Sub
	''' <summary>
	''' Height dispatcher for the narrower width range, with the same cutoffs and sill rules as
	''' R77535. The lower band calls R82641 and the higher band calls R82642. Worked case: width
	''' 100, height 81.4, all-PVC sill, jamb depth 5 1/2" leads to R82641, which sets 5000.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77467(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			' The sill flag may already have been filled by an earlier dispatcher for this window,
			' in which case CustomCondition is not called again.
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd3
			End If
		End If
		If ((winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd3
			End If
		End If
		GoTo ExprEnd4
ExprEnd3:
		' Lower band for widths up to 116.1875.
		Call GeneratePriceMods_PB9_R82641(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd4:
		If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd7
			End If
		End If
		If ((winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd7
			End If
		End If
		GoTo ExprEnd8
ExprEnd7:
		' Higher band for widths up to 116.1875.
		Call GeneratePriceMods_PB9_R82642(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd8:
	End Sub
	''' <summary>
	''' Lower-height, narrower-width leaf. It sets 5000 for the 5 3/8"/5 1/2" group, 5194 for the 6
	''' 5/8"/7 1/4" group, and nothing otherwise.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82641(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 5000.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78403, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 5194.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78405, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Higher-height, narrower-width leaf. It sets 7088 or 7281 for the two jamb depth groups.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82642(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 7088.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78404, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 7281.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78406, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Height dispatcher for the wider width range, with the same rules as R77467: R82643 for the
	''' lower band and R82644 for the higher band. Worked case: width 120, height 80, non-PVC sill,
	''' jamb depth 6 5/8" leads through R77158 and here to R82643, which sets 5633.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77468(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd2
			End If
		End If
		If ((winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd2
			End If
		End If
		GoTo ExprEnd3
ExprEnd2:
		' Lower band for widths from above 116.1875 up to 138.1875.
		Call GeneratePriceMods_PB9_R82643(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd3:
		If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (Not winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd6
			End If
		End If
		If ((winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			If (winProps.CF_IsAllPVCSill) Then
				GoTo ExprEnd6
			End If
		End If
		GoTo ExprEnd7
ExprEnd6:
		' Higher band for the same wider width range.
		Call GeneratePriceMods_PB9_R82644(wsProps, winProps, gaProps, winPMC, iUnit)
ExprEnd7:
	End Sub
	''' <summary>
	''' Lower-height, wider-width leaf. It sets 5392 for the 5 3/8"/5 1/2" group, 5633 for the 6
	''' 5/8"/7 1/4" group, and nothing otherwise.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82643(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 5392.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78407, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 5633.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78409, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Higher-height, wider-width leaf. It sets 7624 or 7865 for the two jamb depth groups, 2232
	''' above R82643 in each.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82644(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 7624.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78408, fCalculatedPrice, False)
		End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 7865.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 78410, fCalculatedPrice, False)
		End If
	End Sub
	''' <summary>
	''' Sets Base Price to 999998 and logs it, regardless of the window's dimensions, sill or jamb
	''' depth. None of the dispatchers in this file call it.
	''' </summary>
	<JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77249(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fCurrentPrice As Single
		Dim fCalculatedPrice As Single
		' If True makes the block run on every call, so the only inputs that matter are the
		' container written to and the unit number passed to the history.
		If True Then
			fCurrentPrice = 0.0F
			fCurrentPrice += 999998.0F
			fCalculatedPrice = fCurrentPrice
			winPMC.SetPriceModValue("Base Price", fCurrentPrice)
			AddPricingHistory("Base Price", fCurrentPrice, iUnit, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 77953, fCalculatedPrice, False)
		End If
	End Sub
#End Region 'GPM GeneratedPriceMods_PB9 Methods
End Class
