' Works out price modifiers for one window unit by walking a tree of conditions over the window's
' answers and frame dimensions. The entry routine first sends the window to further routines by
' product type, then adds a V-Groove glass price looked up by unit width. On the slider triple
' glass path, the routines pick a frame-width band, then a frame-height band whose cutoff depends
' on whether the sill is all PVC, then a fixed base price from the jamb depth answer. Each leaf
' writes its amount into the shared PriceModContainer under a modifier name and logs a matching
' pricing-history entry for iUnit. The all-PVC-sill test runs only when first needed and is cached
' on the WindowInfo_PB7 object, so later height checks reuse it.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

#Region "Pricing Formula for Generic Window for PK135.591 - Part 134"

	''' <summary>
	''' Entry point for this block. It runs the three product-type dispatches first, then the
	''' V-Groove glass blocks, so the "V-Groove Glass" modifier is written after anything those
	''' calls set. The first dispatch tests iBasePType while the other two and all three glass
	''' blocks test iPType, so a window can match on one field and not the other.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R63034(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		' fBaseValue first carries the width into the lookup and is then reused to carry the
		' looked-up price into the history record.
		Dim fBasePrice, fBaseValue As Single
        ' Each If is separate, with no ElseIf. A window whose iBasePType and iPType match
        ' different tests runs more than one dispatch.
        If (winProps.iBasePType = ProductTypes.iSliderTripleGlass) Then GeneratePriceMods_PB7_R63153(wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.iPType = ProductTypes.iArcTripleGlass) Then GeneratePriceMods_PB7_R63154(wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.iPType = ProductTypes.iInEasing52Triple) Then GeneratePriceMods_PB7_R64603(wsProps, winProps, gaProps, winPMC, iUnit)
        ' The glass answer is compared as exact text, so an answer that differs in spacing or case
        ' skips this block.
        If (((winProps.iPType = ProductTypes.iSliderTripleGlass) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))) Then
               fBaseValue = winPMC.ContainingUnit.Width
		' The containing unit's width is the only real dimension passed. The other numeric
		' arguments are zero, and the price book comes from m_iPriceBookID. The three glass blocks
		' differ only in product type, table name and the number passed to AddPricingHistory.
		fBasePrice = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove dbl", "0", fBaseValue, 0, 0, m_iPriceBookID)
		' From here on, fBaseValue equals the price, so the history entry gets the price as both
		' amount and base value, not the width.
		fBaseValue = fBasePrice
		winPMC.SetPriceModValue("V-Groove Glass", fBasePrice)



		' The -1 passed for the sub-unit type is cast with CType because that parameter is typed
		' as the SubUnitTypes enum.
		AddPricingHistory("V-Groove Glass", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63876, fBaseValue, False)


        End If
        ' Same width-driven glass lookup as above, for arc triple glass, using the "Tripl" table.
        If (((winProps.iPType = ProductTypes.iArcTripleGlass) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))) Then
               fBaseValue = winPMC.ContainingUnit.Width
		fBasePrice = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Tripl", "0", fBaseValue, 0, 0, m_iPriceBookID)
		fBaseValue = fBasePrice
		winPMC.SetPriceModValue("V-Groove Glass", fBasePrice)



		AddPricingHistory("V-Groove Glass", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64813, fBaseValue, False)


        End If
        ' Same width-driven glass lookup for the InEasing52Triple type, using the "Quad" table.
        If (((winProps.iPType = ProductTypes.iInEasing52Triple) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))) Then
               fBaseValue = winPMC.ContainingUnit.Width
		fBasePrice = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Quad", "0", fBaseValue, 0, 0, m_iPriceBookID)
		fBaseValue = fBasePrice
		winPMC.SetPriceModValue("V-Groove Glass", fBasePrice)



		AddPricingHistory("V-Groove Glass", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64814, fBaseValue, False)


        End If
    End Sub

	''' <summary>
	''' Picks a frame-width band. The four bands are (0, 59.375], (59.375, 70.375], (70.375, 83.375]
	''' and (83.375, 94.25]. They do not overlap, so at most one call runs. A width of 0 or less, a
	''' width above 94.25, or a hidden width field prices nothing here. Example: width 70.375 fails
	''' the first test (≤ 59.375) and passes 59.375 &lt; w ≤ 70.375, so R63032 runs.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R63153(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        If ((((winProps.DV5_FrameWidthValue <= 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree))))) Then GeneratePriceMods_PB7_R63031(wsProps, winProps, gaProps, winPMC, iUnit)
        If ((((winProps.DV5_FrameWidthValue > 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((((winProps.DV5_FrameWidthValue <= 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree))))) Then GeneratePriceMods_PB7_R63032(wsProps, winProps, gaProps, winPMC, iUnit)
        If ((((winProps.DV5_FrameWidthValue > 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((((winProps.DV5_FrameWidthValue <= 83.375) AndAlso IsVisible(winProps.D5_FrameWidthFree))))) Then GeneratePriceMods_PB7_R63033(wsProps, winProps, gaProps, winPMC, iUnit)
        If ((((winProps.DV5_FrameWidthValue > 83.375) AndAlso IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((((winProps.DV5_FrameWidthValue <= 94.25) AndAlso IsVisible(winProps.D5_FrameWidthFree))))) Then GeneratePriceMods_PB7_R64300(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

	''' <summary>
	''' Picks a height band for the narrowest width band. The first leaf runs when height ≤ 81.1875
	''' on a sill that is not all PVC, or ≤ 81.5 on an all-PVC sill. The second leaf runs above
	''' those cutoffs. Example: at height 81.25 with an all-PVC sill, the first test fails on the
	''' PVC flag, the fallback finds 81.25 ≤ 81.5 with PVC true, and R79680 runs. Without PVC,
	''' R79681 runs.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R63031(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' Tries the non-PVC cutoff first. If this is false, the fallback below gets its chance.
        Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            ' Lazy cache: CustomCondition is called only while the not-set flag is true, and
            ' clearing the flag makes every later check on this window reuse CF_IsAllPVCSill. A
            ' hidden height field never triggers the call.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is above 81.1875, when the field is hidden, or when the sill is
        ' all PVC. The 81.5 cutoff only counts if the sill is all PVC, so a non-PVC sill between
        ' 81.1875 and 81.5 ends up false here.
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' With the height visible, exactly one of the two leaves runs. With it hidden, neither
        ' runs and no base price is set.
        If bCondition Then GeneratePriceMods_PB7_R79680(wsProps, winProps, gaProps, winPMC, iUnit)
        ' Mirror of the test above for tall frames. A non-PVC sill qualifies above 81.1875, an
        ' all-PVC sill only above 81.5.
        bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' An all-PVC sill with height in (81.1875, 81.5] fails both this test and the one above,
        ' which keeps it out of the tall-frame leaf.
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then GeneratePriceMods_PB7_R79681(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

	''' <summary>
	''' Leaf for short frames in the narrowest width band. It sets a fixed "Base Price" from the
	''' jamb depth answer: 4074 for 5 1/2" or 5 3/8", and 4170 for 6 5/8" or 7 1/4". Any other
	''' answer, including an empty one, sets nothing.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R79680(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fBasePrice, fBaseValue As Single
        ' The doubled quote inside the literal stands for one inch mark, so the stored answer must
        ' end in a single ".
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            ' Starting from 0 and adding the constant makes fBasePrice exactly that constant.
            ' Nothing else feeds in.
            fBasePrice = 0
            fBasePrice += 4074
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			' The history number differs per branch, and price and base value are logged as the
			' same amount.
			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63443, fBaseValue, False)
        End If

        ' The two depth tests exclude each other, so at most one base price is written per call.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fBasePrice = 0
            fBasePrice += 4170
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64301, fBaseValue, False)
        End If

    End Sub

	''' <summary>
	''' Leaf for tall frames in the narrowest width band: 4959 for the 5 1/2" and 5 3/8" depths,
	''' 5094 for 6 5/8" and 7 1/4". Other depth answers leave "Base Price" unset.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R79681(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fBasePrice, fBaseValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fBasePrice = 0
            fBasePrice += 4959
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65778, fBaseValue, False)
        End If

        ' Deeper jambs cost 135 more than the shallower pair at this size (5094 − 4959).
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fBasePrice = 0
            fBasePrice += 5094
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65777, fBaseValue, False)
        End If

    End Sub

	''' <summary>
	''' Same height test as R63031, for widths in (59.375, 70.375]. It sends short frames to R79682
	''' and tall frames to R79683, with the same 81.1875 and 81.5 cutoffs.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R63032(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Short-frame leaf, called under the same PVC-dependent cutoff rule as in R63031.
        If bCondition Then GeneratePriceMods_PB7_R79682(wsProps, winProps, gaProps, winPMC, iUnit)
        bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Tall-frame leaf. It excludes the short-frame call above whenever the height is visible.
        If bCondition Then GeneratePriceMods_PB7_R79683(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

	''' <summary>
	''' Short-frame leaf for the second width band: 4300 for the shallow depth pair, 4420 for the
	''' deep pair.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R79682(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fBasePrice, fBaseValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fBasePrice = 0
            fBasePrice += 4300
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63446, fBaseValue, False)
        End If

        ' Deep-jamb branch. It writes the same modifier name, so it would replace a value set
        ' earlier under "Base Price".
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fBasePrice = 0
            fBasePrice += 4420
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64302, fBaseValue, False)
        End If

    End Sub

	''' <summary>
	''' Tall-frame leaf for the second width band: 5285 for the shallow depth pair, 5419 for the
	''' deep pair.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R79683(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fBasePrice, fBaseValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fBasePrice = 0
            fBasePrice += 5285
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64298, fBaseValue, False)
        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fBasePrice = 0
            fBasePrice += 5419
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64303, fBaseValue, False)
        End If

    End Sub

	''' <summary>
	''' Same height test for widths in (70.375, 83.375], sending short frames to R79684 and tall
	''' frames to R79685. Example: height 82 on any sill goes to R79685, since 82 &gt; 81.5.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R63033(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Short-frame leaf for this width band.
        If bCondition Then GeneratePriceMods_PB7_R79684(wsProps, winProps, gaProps, winPMC, iUnit)
        bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Tall-frame leaf for this width band.
        If bCondition Then GeneratePriceMods_PB7_R79685(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

	''' <summary>
	''' Short-frame leaf for the third width band: 4751 for the shallow depth pair, 4885 for the
	''' deep pair.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R79684(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fBasePrice, fBaseValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fBasePrice = 0
            fBasePrice += 4751
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63452, fBaseValue, False)
        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fBasePrice = 0
            fBasePrice += 4885
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65775, fBaseValue, False)
        End If

    End Sub

	''' <summary>
	''' Tall-frame leaf for the third width band: 6181 for the shallow depth pair, 6328 for the deep
	''' pair.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R79685(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
		Dim fBasePrice, fBaseValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fBasePrice = 0
            fBasePrice += 6181
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65776, fBaseValue, False)
        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fBasePrice = 0
            fBasePrice += 6328
			fBaseValue = fBasePrice
			winPMC.SetPriceModValue("Base Price", fBasePrice)


			AddPricingHistory("Base Price", fBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64304, fBaseValue, False)
        End If

    End Sub

	''' <summary>
	''' Same height test for the widest band, (83.375, 94.25]. It hands off to R79686 for short
	''' frames and R79687 for tall frames.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R64300(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim bCondition As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Short-frame leaf for the widest band, under the same PVC-dependent cutoff.
        If bCondition Then GeneratePriceMods_PB7_R79686(wsProps, winProps, gaProps, winPMC, iUnit)
        bCondition = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Tall-frame leaf for the widest band. It runs above 81.1875 on a sill that is not all
        ' PVC, or above 81.5 on an all-PVC sill.
        If bCondition Then GeneratePriceMods_PB7_R79687(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

#End Region 'Pricing Formula for Generic Window for PK135.591 - Part 134

End Class
