' Picks and records a fixed base price for a PB7 window by walking a decision tree. A dispatcher
' chooses a band by frame width. A band method then chooses a height tier, where the height limit
' depends on an all-PVC-sill custom condition. A leaf method sets the price from the base jamb
' depth answer. Every method takes the same five arguments and passes them down unchanged. The
' band methods share the sill result cached on winProps through the CF_IsAllPVCSill and
' CFNotSet_IsAllPVCSill pair, and the leaves write to winPMC and the pricing history. Every width
' and height test also requires its free-entry field to be visible, so a hidden dimension produces
' no price along this path.
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing


	''' <summary>
	''' Sends the visible frame width to one of four band methods: (0, 89.125], (89.125, 105.625],
	''' (105.625, 125.125] and (125.125, 141.5]. The bands share edges, but each upper bound is
	''' inclusive and each lower bound exclusive, so at most one call runs. For example, width 100
	''' fails the first band (100 &gt; 89.125), passes the second and reaches R82109 alone. Width
	''' 141.5 still reaches R82111. Zero, negative values, anything above 141.5 and a hidden width
	''' call nothing.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82087(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' The outer and inner tests are two halves of one range check, so swapping their nesting
		' would not change which band runs. A width of exactly 89.125 lands here, not in the next
		' band.
		If ((winProps.DV5_FrameWidthValue <= 89.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			If ((winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
				GeneratePriceMods_PB7_R82108(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
		End If

		If ((winProps.DV5_FrameWidthValue <= 105.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			If ((winProps.DV5_FrameWidthValue > 89.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
				GeneratePriceMods_PB7_R82109(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
		End If

		If ((winProps.DV5_FrameWidthValue > 105.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			If ((winProps.DV5_FrameWidthValue <= 125.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
				GeneratePriceMods_PB7_R82110(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
		End If

		' 141.5 is the top of the last band, and no branch here handles wider frames, so such a
		' window gets no base price from this method.
		If ((winProps.DV5_FrameWidthValue > 125.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			If ((winProps.DV5_FrameWidthValue <= 141.5) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
				GeneratePriceMods_PB7_R82111(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
		End If


	End Sub


	''' <summary>
	''' For the narrowest width band, picks one of two height tiers. Without an all-PVC sill the
	''' lower tier ends at 81.1875, and with one it ends at 81.5. Example: height 81.3 with no
	''' all-PVC sill fails the first test (81.3 &gt; 81.1875) and fails the fallback because the
	''' sill test is false. It then passes the second block's first test and reaches R82147. The
	''' same height with an all-PVC sill reaches R82144 through the fallback instead.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82108(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' First route into the lower tier: height at most 81.1875, height field visible, and not
		' an all-PVC sill.
		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			' The custom condition is evaluated lazily and at most once per winProps, because the
			' NotSet flag is cleared after the first evaluation and later checks on the same
			' winProps reuse CF_IsAllPVCSill. If the height is hidden or out of range here, the
			' condition is not evaluated at this step.
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		' Fallback route: heights up to 81.5 qualify only when the sill is all PVC. A height
		' between 81.1875 and 81.5 therefore falls in the lower tier for an all-PVC sill and in
		' the upper tier otherwise.
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		' The two routes combine as an OR, so R82144 runs at most once even when a route succeeds.
		If bCondition Then
			GeneratePriceMods_PB7_R82144(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' For a visible height, the upper tier is the exact complement of the lower tier: above
		' 81.1875 without an all-PVC sill, or above 81.5 with one. bCondition is recomputed from
		' scratch, so the first tier's result does not carry over. If the height field is not
		' visible, neither tier runs.
		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			' For an all-PVC sill at exactly 81.5, this test fails, so only the lower tier has
			' fired.
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R82147(wsProps, winProps, gaProps, winPMC, iUnit)
		End If


	End Sub


	''' <summary>
	''' Leaf for the narrow band's lower height tier: writes a fixed base price chosen by the base
	''' jamb depth answer. Answers are compared as whole strings including the inch mark, so any
	''' answer outside the four listed sets no price and records no history.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82144(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		' The 5 1/2 and 5 3/8 inch depths share one price. The two depth groups are disjoint, so
		' at most one block below runs.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 7134 - D83
			Dim dBPAge As Single = 0.0
			' dBPTotal starts at 0 and has one constant added, so the stored value equals the
			' constant, 7134 here. dBPAge mirrors it for the history entry.
			Dim dBPTotal As Single = 0.0
			dBPTotal += 7134
			dBPAge = dBPTotal
			' The price is stored in winPMC under the "Base Price" name, and the same amount is
			' then logged with iUnit and this branch's own integer identifier, 82131 here.
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82131, dBPAge, False)
		End If


		' The deeper jambs, 6 5/8 and 7 1/4 inch, are priced at 7269, which is 135 more than the
		' shallow group.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 7269 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 7269
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82130, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' Leaf for the narrow band's upper height tier: same depth grouping as R82144 but higher
	''' prices, 10893 for the shallow group and 11027 for the deep group.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82147(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 10893 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 10893
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82085, dBPAge, False)
		End If


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 11027 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 11027
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82116, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' Second width band, (89.125, 105.625]: uses the same height and sill tiering as R82108,
	''' sending the lower tier to R82145 and the upper tier to R82146. A window with height 80 and
	''' no all-PVC sill passes the first test and reaches R82145 only, because both upper-tier tests
	''' fail.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82109(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R82145(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Recomputed, so the upper tier is decided independently of the lower one.
		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R82146(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

	End Sub


	''' <summary>
	''' Leaf for the second band's lower tier: 7676 for 5 1/2 or 5 3/8 inch depths and 7823 for 6
	''' 5/8 or 7 1/4 inch. Any other answer leaves winPMC untouched here.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82145(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 7676 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 7676
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82127, dBPAge, False)
		End If


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 7823 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 7823
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82126, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' Leaf for the second band's upper tier, with prices 12199 and 12346 by the same depth
	''' grouping.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82146(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 12199 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 12199
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82105, dBPAge, False)
		End If


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 12346 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 12346
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82117, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' Third width band, (105.625, 125.125]: uses the same height and sill split, with the lower
	''' tier going to R82148 and the upper tier to R82149. Example: height 81.4 with an all-PVC sill
	''' fails the first test, passes the fallback and reaches R82148. The second block then fails
	''' both of its tests, so R82149 is not called.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82110(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R82148(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R82149(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

	End Sub


	''' <summary>
	''' Leaf for the third band's lower tier: 8901 for the shallow depths and 9048 for the deep
	''' ones.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82148(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 8901 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 8901
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82125, dBPAge, False)
		End If


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 9048 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 9048
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82124, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' Leaf for the third band's upper tier: 15641 or 15815 by depth group.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82149(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 15641 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 15641
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82106, dBPAge, False)
		End If


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 15815 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 15815
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82118, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' Widest band, (125.125, 141.5]: sends the lower tier to R82150 and the upper tier to R82151,
	''' with the same 81.1875 and 81.5 height limits and the same shared sill cache.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82111(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R82150(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			GeneratePriceMods_PB7_R82151(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

	End Sub


	''' <summary>
	''' Leaf for the widest band's lower tier: 9854 for the shallow depths and 10028 for the deep
	''' ones.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82150(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 9854 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 9854
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82123, dBPAge, False)
		End If


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 10028 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 10028
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82122, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' Leaf for the widest band's upper tier. Its prices, 15641 and 15815, equal those of R82149,
	''' but the identifiers passed to the history here, 82107 and 82119, differ from that method's.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82151(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			'SetBasePrice using Base Price 15641 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 15641
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82107, dBPAge, False)
		End If


		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
			'SetBasePrice using Base Price 15815 - D83
			Dim dBPAge As Single = 0.0
			Dim dBPTotal As Single = 0.0
			dBPTotal += 15815
			dBPAge = dBPTotal
			winPMC.SetPriceModValue("Base Price", dBPTotal)
			AddPricingHistory("Base Price", dBPTotal, iUnit, -1, SubUnitTypes.UnSet, -1, "=", 82119, dBPAge, False)
		End If

	End Sub


	''' <summary>
	''' A second width dispatcher with two bands: (0, 116.1875] goes to R82089 and (116.1875,
	''' 138.1875] goes to R82090, behind the same visibility gate as R82087. Example: width 120
	''' exceeds the first band's upper bound and reaches R82090. Widths above 138.1875 or a hidden
	''' width call neither method. This method does not read the height or the sill cache itself.
	''' </summary>
	<JitInPKCachingAttribute()> _
	 Private Sub GeneratePriceMods_PB7_R82057(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		If ((winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			If ((winProps.DV5_FrameWidthValue <= 116.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
				GeneratePriceMods_PB7_R82089(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
		End If

		' A width of exactly 116.1875 stays in the first band, because this lower bound is
		' exclusive.
		If ((winProps.DV5_FrameWidthValue <= 138.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
			If ((winProps.DV5_FrameWidthValue > 116.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
				GeneratePriceMods_PB7_R82090(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
		End If


	End Sub


End Class
