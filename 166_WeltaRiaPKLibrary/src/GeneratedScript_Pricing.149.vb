' Computes a window's "Base Price" price mod from its frame height, frame width, sill type and
' jamb depth answer. Router methods test the frame dimensions against fixed limits and pass the
' same five arguments down to leaf methods. Each leaf picks one of two amounts by the jamb depth
' answer, writes it into the window's PriceModContainer and logs it through AddPricingHistory. The
' height routers cut off at 81.1875 normally and at 81.5 when the IsAllPVCSill custom condition
' holds, so for a visible height exactly one of their two leaves runs. That condition is evaluated
' only while CFNotSet_IsAllPVCSill is set and is then kept on the WindowInfo_PB7, so every router
' reads the same stored answer.
Imports ZALDETIA.Contracts
Imports ZALDETIA.Contracts.Common
Imports ZALDETIA.Contracts.Geometry
Imports BL = ZALDETIA.BusinessLogic
Imports ZALDETIA.BusinessLogic.Common
Imports ZALDETIA.Contracts.Utility
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

	''' <summary>
	''' Chooses a base-price leaf by frame height, with the cutoff set by the sill. R75134 takes
	''' heights up to 81.1875, or up to 81.5 when IsAllPVCSill holds, and R75135 takes everything
	''' above those limits. Only heights between 81.1875 and 81.5 get a result that depends on the
	''' sill.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65330(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' A visible height of at most 81.1875 qualifies here unless the sill is all PVC. When the
		' height is hidden, AndAlso stops before IsVisible's partner checks, and the custom
		' condition is never evaluated.
		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			' Evaluates the custom condition lazily and then clears the flag. Later checks in this
			' method, and in the other routers that receive the same winProps, reuse the stored
			' result instead of calling CustomCondition again.
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		' This is the fallback for all-PVC sills, whose lower band reaches 81.5. For a height of
		' 81.3 with IsAllPVCSill true, the first test gives Not True, this one passes, and R75134
		' runs. With IsAllPVCSill false, both tests fail and the height falls to the upper band.
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75134(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' The upper band mirrors the lower one: above 81.1875 for other sills, above 81.5 for
		' all-PVC sills. bCondition is reassigned here, so the lower band's outcome does not carry
		' over. A height of 81.3 lands here only when IsAllPVCSill is false.
		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' For a visible height exactly one of the two calls runs. For a hidden height neither
		' runs, and no base price is set.
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75135(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Sets the base price for the lower height band from the jamb depth answer: 7955 for "5 1/2""
	''' or "5 3/8"", and 8102 for "7 1/4"" or "6 5/8"". Any other answer sets no price and records
	''' no history.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75134(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' fCumPrice holds the running total. With a single step per branch it always equals
		' fPartPrice.
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		' The answers are compared as exact text, including the trailing double-quote character.
		' An answer written any other way matches neither branch.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 7955!)
			fCumPrice = fPartPrice
			' SetPriceModValue receives the whole amount rather than an increment. The two
			' branches test disjoint answers, so at most one of them writes.
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			' The history entry carries the unit number converted to Single, the "=" operator, the
			' rule number for this branch and fCumPrice as the total.
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75133, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 8102!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75132, fCumPrice, False)
		End If
	End Sub

	''' <summary>
	''' This is the upper-height-band counterpart of R75134, with larger amounts. It sets 12493 for
	''' the 5 1/2 and 5 3/8 depths and 12640 for the 7 1/4 and 6 5/8 depths.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75135(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			' Starting from 0 and adding one constant gives exactly that constant. For example, a
			' "5 3/8"" answer ends with fPartPrice and fCumPrice both at 12493.
			fPartPrice = (fPartPrice + 12493!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65329, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 12640!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65328, fCumPrice, False)
		End If
	End Sub

	''' <summary>
	''' Applies the same height and sill routing as R65330, but sends the lower band to R75138 and
	''' the upper band to R75139. The cached IsAllPVCSill result is shared with the other routers
	''' through winProps.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65333(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		' A height of exactly 81.5 reaches R75138 only with an all-PVC sill. For any other sill,
		' that height fails both lower tests and is priced by R75139.
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75138(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' The upper-band check runs even after the lower-band call, but the two sets of limits are
		' complementary for a visible height. So a window never gets both leaves.
		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75139(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Sets the lower-height-band base price for this route: 9212 for the 5 1/2 and 5 3/8 depths,
	''' and 9359 for the 7 1/4 and 6 5/8 depths.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75138(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 9212!)
			fCumPrice = fPartPrice
			' This overwrites whatever "Base Price" the container held, so the last leaf to run
			' decides the value.
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75137, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 9359!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75136, fCumPrice, False)
		End If
	End Sub

	''' <summary>
	''' Sets the upper-height-band base price for this route: 14455 for the 5 1/2 and 5 3/8 depths,
	''' and 14570 for the 7 1/4 and 6 5/8 depths.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75139(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 14455!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65332, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 14570!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65331, fCumPrice, False)
		End If
	End Sub

	''' <summary>
	''' Applies the same height and sill routing as R65330, with R75142 for the lower band and
	''' R75143 for the upper band.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65336(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		' The sill condition is read from the cache when an earlier router already set it.
		' Reaching this line therefore triggers a CustomCondition call only if no earlier router
		' did.
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75142(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Example: a visible height of 82 passes the 81.1875 test, but with an all-PVC sill the
		' Not makes it false. It then passes the 81.5 test with IsAllPVCSill true, so R75143 runs
		' either way.
		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75143(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Sets the lower-height-band base price for this route: 10229 for the 5 1/2 and 5 3/8 depths,
	''' and 10403 for the 7 1/4 and 6 5/8 depths.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75142(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 10229!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75141, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 10403!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75140, fCumPrice, False)
		End If
	End Sub

	''' <summary>
	''' Sets the upper-height-band base price for this route: 15959 for the 5 1/2 and 5 3/8 depths,
	''' and 16133 for the 7 1/4 and 6 5/8 depths.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75143(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 15959!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65335, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 16133!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65334, fCumPrice, False)
		End If
	End Sub

	''' <summary>
	''' Routes by frame width into four contiguous bands, each with an exclusive lower limit and an
	''' inclusive upper limit: (0, 90.125], (90.125, 106.625], (106.625, 126.125] and (126.125,
	''' 142.5]. A width of exactly 90.125 goes to R65341. A hidden width, a width of 0 or less, or a
	''' width above 142.5 matches no band and prices nothing.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R63173(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Both halves repeat the visibility check on the same field. The lower limit of 0 keeps an
		' empty or negative width out of the first band.
		If ((winProps.DV5_FrameWidthValue <= 90.125!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue > 0!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) Then
			Me.GeneratePriceMods_PB7_R65341(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' A width of 95 fails the first band's upper limit and passes here, so only R65342 runs.
		If ((winProps.DV5_FrameWidthValue <= 106.625!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue > 90.125!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) Then
			Me.GeneratePriceMods_PB7_R65342(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' This band starts at the previous band's top of 106.625. A width such as 104 therefore
		' runs only the previous router.
		If ((winProps.DV5_FrameWidthValue <= 126.125!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue > 106.625!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) Then
			Me.GeneratePriceMods_PB7_R65347(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If ((winProps.DV5_FrameWidthValue <= 142.5!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue > 126.125!) AndAlso (Me.IsVisible(winProps.D5_FrameWidthFree))) Then
			Me.GeneratePriceMods_PB7_R65350(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Applies the same height and sill routing as R65330 for the narrowest width band, with R75146
	''' for the lower height band and R75147 for the upper one.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R65341(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75146(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' A visible height of 81.4 with a non-PVC sill fails the lower-band tests and passes here.
		' The same height with an all-PVC sill passes the lower band instead.
		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5!) AndAlso (Me.IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			Me.GeneratePriceMods_PB7_R75147(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Sets the base price for the narrowest width band and lower height band: 7394 for the 5 1/2
	''' and 5 3/8 depths, and 7529 for the 7 1/4 and 6 5/8 depths.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75146(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 7394!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75145, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 7529!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 75144, fCumPrice, False)
		End If
	End Sub

	''' <summary>
	''' Sets the base price for the narrowest width band and upper height band: 11157 for the 5 1/2
	''' and 5 3/8 depths, and 11292 for the 7 1/4 and 6 5/8 depths.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R75147(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim fCumPrice As Single
		Dim fPartPrice As Single
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 11157!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65338, fCumPrice, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			fPartPrice = 0!
			fPartPrice = (fPartPrice + 11292!)
			fCumPrice = fPartPrice
			winPMC.SetPriceModValue("Base Price", fPartPrice)
			' The rule number logged here differs from R75146's numbers, so the history shows
			' which height band priced the window.
			Me.AddPricingHistory("Base Price", fPartPrice, CType(iUnit,Single), -1!, -1, -1!, "=", 65337, fCumPrice, False)
		End If
	End Sub

End Class
