' Computes per-window values for two price modifiers, the non-stock and stock variants of one
' glass option, and records each assignment through AddPricingHistory. The entry routine first
' sets both modifiers to one fixed large value. It then picks a width-band routine by the window's
' base product type, and that routine picks a height routine by frame width. The height routine
' overwrites both modifiers with a table amount. Back in the entry routine, the non-stock value is
' doubled and then one modifier is zeroed according to a cached stock-size condition. All results
' pass through the shared PriceModContainer and the cached condition fields on the window info
' object.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
	Inherits WeltaRia.PKLibrary.NonCS_Pricing
	
    ''' <summary>
    ''' Entry routine for this modifier pair. The caller supplies a container that is both read and
    ''' written here, and iUnit is only passed on to the history records. The steps must run in this
    ''' order: seed, table lookup, doubling, then stock-size zeroing, because each later step reads
    ''' or overwrites what the earlier one left in winPMC.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86055(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
' fRunningValue holds the amount being built and finally stored. fCurrentValue is the operand
' logged with each history entry: it equals the stored amount for "=" steps and holds the factor
' for the "x" step.
Dim fCurrentValue As Single
Dim fRunningValue As Single
	' Seeds both modifiers with the same value so that a window whose product type, width or
	' height matches no band below still ends up with a defined amount. Each assignment is logged
	' with the "=" operator.
	If (True) Then
        fRunningValue = 0
        fRunningValue += 999998
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86053, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 999998
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86056, fCurrentValue, False)
    End If
	' With distinct product-type members, at most one of these three equality tests matches a
	' given iBasePType. If none matches, the seeded values stay in place.
	If (winProps.iBasePType = ProductTypes.PK8) Then
		GeneratePriceMods_PB9_R86058(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iBasePType = ProductTypes.PK5) Then
		GeneratePriceMods_PB9_R86079(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iBasePType = ProductTypes.PK22) Then
		GeneratePriceMods_PB9_R86100(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	' Doubles the current non-stock value. fRunningValue starts at the factor 2, which is also
	' what fCurrentValue records for the "x" entry, and the product is then stored. For a PK8
	' window 60 wide and 80 high, the band routine leaves 443, so 886 is stored. With no band
	' match the result is 2 × 999998 = 1999996, still exact in Single. The stock modifier is not
	' doubled.
	If (True) Then
        fRunningValue = 0
        fRunningValue += 2
        fCurrentValue = fRunningValue
        fRunningValue *= winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "x", 86110, fCurrentValue, False)
    End If
	' Evaluates the IsIGLOOStockSize custom condition at most once per window info object. The
	' result is cached in CF_IsIGLOOStockSize and the CFNotSet flag is cleared, so later checks
	' reuse it. The condition receives the container, so it sees the values written above.
	If (winProps.CFNotSet_IsIGLOOStockSize) Then
        winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsIGLOOStockSize = False
    End If
	' A stock-size window gets a zero non-stock modifier, discarding the doubled amount, while its
	' stock modifier keeps the table value.
	If (winProps.CF_IsIGLOOStockSize) Then
        fRunningValue = 0
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86111, fCurrentValue, False)
    End If
	' Same lazy guard as above. Once the first guard has run, the flag is already False, so the
	' condition is not evaluated a second time.
	If (winProps.CFNotSet_IsIGLOOStockSize) Then
        winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsIGLOOStockSize = False
    End If
	' Complement of the block above. Because the cached flag cannot change between the two tests,
	' exactly one modifier of the pair ends at zero: a non-stock-size window keeps the doubled
	' non-stock value and has its stock modifier zeroed.
	If (Not winProps.CF_IsIGLOOStockSize) Then
        fRunningValue = 0
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86112, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Width dispatcher for PK8 windows, with bands ending at 59.375, 70.375 and 83.375. Each upper
    ''' bound is inclusive, so a width of exactly 70.375 goes to the second band and 70.4 to the
    ''' third. The bands do not overlap, so at most one height routine runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86058(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	' Every band also requires the free frame-width dimension to be visible. When it is not, no
	' band routine runs and both modifiers keep the seeded value. A NaN width fails every
	' comparison, with the same effect.
	If ((winProps.DV9_FrameWidthValue <= 59.375) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		GeneratePriceMods_PB9_R86059(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If ((winProps.DV9_FrameWidthValue > 59.375) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		' The outer test makes the lower bound exclusive; this inner test makes the upper bound
		' inclusive.
		If ((winProps.DV9_FrameWidthValue <= 70.375) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86063(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End If
	If ((winProps.DV9_FrameWidthValue > 70.375) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		If ((winProps.DV9_FrameWidthValue <= 83.375) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86068(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End If
	' The top band has no upper limit.
	If ((winProps.DV9_FrameWidthValue > 83.375) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		GeneratePriceMods_PB9_R86073(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub


    ''' <summary>
    ''' Height routine for the narrowest PK8 band: frames up to 81.1875 high get 375, taller ones
    ''' 544, written identically to the non-stock and stock modifiers. Both branches need the free
    ''' frame-height dimension visible; otherwise nothing is written and the seeded values remain.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86059(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	' A height of exactly 81.1875 takes this branch, while 81.2 takes the next one.
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 375
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86057, fCurrentValue, False)
        ' The stock modifier is built from a freshly reset running value rather than reusing the
        ' non-stock one, so each assignment gets its own history entry.
        fRunningValue = 0
        fRunningValue += 375
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86060, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 544
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86061, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 544
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86062, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Height routine for PK8 widths above 59.375 up to 70.375: 443 for heights up to 81.1875 and
    ''' 581 above, for both modifiers.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86063(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 443
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86064, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 443
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86065, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 581
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86066, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 581
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86067, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Height routine for PK8 widths above 70.375 up to 83.375. Both height branches assign 598, so
    ''' height only changes which history entries are recorded. A hidden height dimension still
    ''' leaves the seeded value.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86068(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 598
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86069, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 598
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86070, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 598
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86071, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 598
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86072, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Height routine for PK8 widths above 83.375: 657 for heights up to 81.1875 and 865 above. For
    ''' example, a 90 by 82 frame takes the second branch, and after doubling in the entry routine
    ''' the non-stock modifier holds 1730 unless the window is stock size.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86073(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 657
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86074, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 657
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86075, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 865
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86076, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 865
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86077, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Width dispatcher for PK5 windows, following the PK8 pattern with bands ending at 87.6875,
    ''' 104.1875 and 123.6875. Each upper bound is inclusive, and no band is selected when the free
    ''' width dimension is hidden.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86079(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	If ((winProps.DV9_FrameWidthValue <= 87.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		GeneratePriceMods_PB9_R86080(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If ((winProps.DV9_FrameWidthValue > 87.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		If ((winProps.DV9_FrameWidthValue <= 104.1875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86084(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End If
	If ((winProps.DV9_FrameWidthValue > 104.1875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		If ((winProps.DV9_FrameWidthValue <= 123.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R86089(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End If
	' Widths above 123.6875 have no upper limit.
	If ((winProps.DV9_FrameWidthValue > 123.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		GeneratePriceMods_PB9_R86094(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub


    ''' <summary>
    ''' Height routine for PK5 widths up to 87.6875: 561 for heights up to 81.1875 and 816 above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86080(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 561
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86078, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 561
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86081, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 816
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86082, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 816
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86083, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Height routine for PK5 widths above 87.6875 up to 104.1875: 669 for heights up to 81.1875
    ''' and 872 above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86084(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 669
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86085, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 669
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86086, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 872
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86087, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 872
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86088, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Height routine for PK5 widths above 104.1875 up to 123.6875. Both height branches assign
    ''' 899, so only the recorded history entries differ.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86089(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 899
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86090, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 899
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86091, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 899
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86092, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 899
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86093, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Height routine for PK5 widths above 123.6875: 985 for heights up to 81.1875 and 1296 above.
    ''' A 130 by 90 frame that is not stock size ends with 2592 for non-stock and 0 for stock.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86094(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 985
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86095, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 985
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86096, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 1296
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86097, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 1296
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86098, fCurrentValue, False)
    End If
End Sub


    ''' <summary>
    ''' Width dispatcher for PK22 windows, with a single split at 116.1875 that is inclusive on the
    ''' lower side. Wider frames go to GeneratePriceMods_PB9_R86105, and a hidden width dimension
    ''' selects neither branch.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86100(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	If ((winProps.DV9_FrameWidthValue <= 116.1875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		GeneratePriceMods_PB9_R86101(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If ((winProps.DV9_FrameWidthValue > 116.1875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
		GeneratePriceMods_PB9_R86105(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub


    ''' <summary>
    ''' Height routine for PK22 widths up to 116.1875: 747 for heights up to 81.1875 and 1088 above,
    ''' for both modifiers, before the entry routine doubles the non-stock value.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R86101(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fCurrentValue As Single
Dim fRunningValue As Single
	If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 747
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86099, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 747
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86102, fCurrentValue, False)
    End If
	If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
        fRunningValue = 0
        fRunningValue += 1088
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86103, fCurrentValue, False)
        fRunningValue = 0
        fRunningValue += 1088
        fCurrentValue = fRunningValue
		winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fRunningValue)
        AddPricingHistory("LowE-Plus Glass - Stock", fRunningValue, iUnit, -1, -1, -1, "=", 86104, fCurrentValue, False)
    End If
End Sub
End Class
