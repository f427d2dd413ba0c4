' Sets one fixed "Base Price" for a window from three of its answers: frame width, frame height
' and base jamb depth. R77603 sorts a positive, visible frame width into one of four bands that
' end at 141.5, and each band's method then splits on a frame height of 81.1875. The chosen leaf
' method picks one of two prices by the jamb depth answer, writes it to winPMC and logs it through
' AddPricingHistory. R77609 does the height split alone and leads to R77616 or R77617. In each
' leaf the two answer groups share no value, so at most one price is written; a width, height or
' answer outside the tested ranges or strings writes nothing.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	
    ''' <summary>
    ''' Sets 4469 for a 5 3/8" or 5 1/2" jamb depth answer and 4577 for 6 5/8" or 7 1/4", the same
    ''' pair that R77626 sets. Any other answer, including Nothing (which VB compares as an empty
    ''' string), sets no price and adds no history entry.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77614(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' price and startPrice are assigned inside a branch before they are read, so their default
		' of 0 never reaches the container or the history.
		Dim price As Single
		Dim startPrice As Single
		' The two answer groups are disjoint, so at most one of the two If blocks runs and the
		' second cannot overwrite the first.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79179 As Single = 0
			' The accumulator starts at 0 and gets one constant, so price ends as exactly 4469.
			' Single holds whole numbers of this size without rounding.
			price_RULE_PB9_79179 = price_RULE_PB9_79179 + 4469
			price = price_RULE_PB9_79179
			' The container write comes first; the history call then gets this same value as both
			' its price and its start price.
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            ' The rule number 79179 matches the local's suffix, which ties this history entry to
            ' the branch that produced it. The -1, seNoSubUnit, "=" and False arguments are the
            ' same in every history call in this file.
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79179, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79180 As Single = 0
			price_RULE_PB9_79180 = price_RULE_PB9_79180 + 4577
			price = price_RULE_PB9_79180
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79180, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' Same shape as R77614, with 7936 and 8043, the pair that R77627 also sets.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77615(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79181 As Single = 0
			price_RULE_PB9_79181 = price_RULE_PB9_79181 + 7936
			price = price_RULE_PB9_79181
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79181, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79182 As Single = 0
			price_RULE_PB9_79182 = price_RULE_PB9_79182 + 8043
			price = price_RULE_PB9_79182
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79182, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' Splits on frame height alone, with no width band: a visible height up to and including
    ''' 81.1875 goes to R77616 and anything above it goes to R77617. If the height field is not
    ''' visible, neither call is made and no price is set.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77609(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Example: a height of exactly 81.1875 passes <= here and fails > below, so it reaches
		' only R77616; 81.25 reaches only R77617.
		If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77616(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77617(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
    ''' <summary>
    ''' Sets 5640 for a 5 3/8" or 5 1/2" jamb and 5767 for a 6 5/8" or 7 1/4" jamb.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77616(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79183 As Single = 0
			' Worked value: 0 + 5640 = 5640, the same value that R77623 sets for the same answers.
			price_RULE_PB9_79183 = price_RULE_PB9_79183 + 5640
			price = price_RULE_PB9_79183
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79183, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79184 As Single = 0
			price_RULE_PB9_79184 = price_RULE_PB9_79184 + 5767
			price = price_RULE_PB9_79184
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79184, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' The 6 5/8" and 7 1/4" check comes first here. The two answer groups never overlap, so the
    ''' order of the checks does not change which price is set. The prices are 9477 for 6 5/8" or 7
    ''' 1/4" and 9349 for 5 3/8" or 5 1/2".
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77617(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79185 As Single = 0
			price_RULE_PB9_79185 = price_RULE_PB9_79185 + 9477
			price = price_RULE_PB9_79185
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            ' Rule 79185 is logged for 9477 here, while R77624 logs the same 9477 under rule
            ' 79202, so the history entries tell the two paths apart.
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79185, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79186 As Single = 0
			price_RULE_PB9_79186 = price_RULE_PB9_79186 + 9349
			price = price_RULE_PB9_79186
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79186, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' Sorts the frame width into one of four bands and calls that band's method: (0, 89.125] to
    ''' R77619, (89.125, 105.625] to R77620, (105.625, 125.125] to R77621 and (125.125, 141.5] to
    ''' R77622. The band edges share no value, so at most one band method runs per call.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77603(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The outer test rejects a width of zero or less and a hidden width field, so no band
		' method runs for either.
		If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
			If winProps.DV9_FrameWidthValue <= 89.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
				Call GeneratePriceMods_PB9_R77619(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
            ' The nested Ifs form a band test: the width must be over 89.125 and at most 105.625.
            ' Example: 100 lands here, while 89.125 itself belongs to the first band.
            If winProps.DV9_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                If winProps.DV9_FrameWidthValue > 89.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                    Call GeneratePriceMods_PB9_R77620(wsProps, winProps, gaProps, winPMC, iUnit)
                End If
            End If
			If winProps.DV9_FrameWidthValue <= 125.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                If winProps.DV9_FrameWidthValue > 105.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                    Call GeneratePriceMods_PB9_R77621(wsProps, winProps, gaProps, winPMC, iUnit)
                End If
            End If
			' A width over 141.5 passes the outer test but matches no band, so no band method runs
			' and no price is set. Example: 141.5 still reaches R77622, but 141.6 reaches nothing.
			If winProps.DV9_FrameWidthValue > 125.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                If winProps.DV9_FrameWidthValue <= 141.5 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                    Call GeneratePriceMods_PB9_R77622(wsProps, winProps, gaProps, winPMC, iUnit)
                End If
            End If
        End If
	End Sub
	
    ''' <summary>
    ''' For the band (0, 89.125], a visible height up to 81.1875 takes R77630 and a taller one takes
    ''' R77631.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77619(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77630(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Only the width is checked for a positive value, so a height of zero or below still
		' passes the first test and reaches R77630.
		If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77631(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77630(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79187 As Single = 0
			' 3557 and 3655 are the lowest prices in this file: the narrowest width band at the
			' shorter height.
			price_RULE_PB9_79187 = price_RULE_PB9_79187 + 3557
			price = price_RULE_PB9_79187
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79187, startPrice, False)
        End If
		' In every leaf method in this file, the 6 5/8" or 7 1/4" price is the higher of the two;
		' here it is 3655 against 3557.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79188 As Single = 0
			price_RULE_PB9_79188 = price_RULE_PB9_79188 + 3655
			price = price_RULE_PB9_79188
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79188, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' Taller frames in the first width band get 6341 or 6439.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77631(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79189 As Single = 0
			price_RULE_PB9_79189 = price_RULE_PB9_79189 + 6341
			price = price_RULE_PB9_79189
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79189, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79190 As Single = 0
			price_RULE_PB9_79190 = price_RULE_PB9_79190 + 6439
			price = price_RULE_PB9_79190
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79190, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' For the band (89.125, 105.625], the same height split leads to R77628 or R77629.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77620(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77628(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77629(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77628(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		' Worked path: width 100, height 80 and answer 5 1/2" pass through R77603 and R77620 to
		' reach this block, which sets 3827.
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79191 As Single = 0
			price_RULE_PB9_79191 = price_RULE_PB9_79191 + 3827
			price = price_RULE_PB9_79191
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79191, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79192 As Single = 0
			price_RULE_PB9_79192 = price_RULE_PB9_79192 + 3935
			price = price_RULE_PB9_79192
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79192, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' Taller frames in the second width band get 6853 or 6960.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77629(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79193 As Single = 0
			price_RULE_PB9_79193 = price_RULE_PB9_79193 + 6853
			price = price_RULE_PB9_79193
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79193, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79194 As Single = 0
			price_RULE_PB9_79194 = price_RULE_PB9_79194 + 6960
			price = price_RULE_PB9_79194
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79194, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' For the band (105.625, 125.125], the height split leads to R77626 or R77627.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77621(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77626(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77627(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77626(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79195 As Single = 0
			' 4469 and 4577 are the same values R77614 sets, but here they are logged under rules
			' 79195 and 79196.
			price_RULE_PB9_79195 = price_RULE_PB9_79195 + 4469
			price = price_RULE_PB9_79195
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79195, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79196 As Single = 0
			price_RULE_PB9_79196 = price_RULE_PB9_79196 + 4577
			price = price_RULE_PB9_79196
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79196, startPrice, False)
        End If
    End Sub
	
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77627(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79197 As Single = 0
			' 7936 and 8043 match R77615's values, but the rule numbers 79197 and 79198 differ.
			price_RULE_PB9_79197 = price_RULE_PB9_79197 + 7936
			price = price_RULE_PB9_79197
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79197, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79198 As Single = 0
			price_RULE_PB9_79198 = price_RULE_PB9_79198 + 8043
			price = price_RULE_PB9_79198
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79198, startPrice, False)
        End If
    End Sub
	
    ''' <summary>
    ''' For the band (125.125, 141.5], the height split leads to R77623 or R77624.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77622(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77623(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
			Call GeneratePriceMods_PB9_R77624(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77623(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79199 As Single = 0
			' 5640 and 5767 are the same values R77616 sets under rules 79183 and 79184.
			price_RULE_PB9_79199 = price_RULE_PB9_79199 + 5640
			price = price_RULE_PB9_79199
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79199, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79200 As Single = 0
			price_RULE_PB9_79200 = price_RULE_PB9_79200 + 5767
			price = price_RULE_PB9_79200
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79200, startPrice, False)
        End If
    End Sub
	
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77624(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim price As Single
		Dim startPrice As Single
		If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
			Dim price_RULE_PB9_79201 As Single = 0
			' The widest band with the taller height gets 9349 or 9477, the highest pair in this
			' file. It matches R77617's values but uses different rule numbers.
			price_RULE_PB9_79201 = price_RULE_PB9_79201 + 9349
			price = price_RULE_PB9_79201
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79201, startPrice, False)
        End If
		If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
			Dim price_RULE_PB9_79202 As Single = 0
			price_RULE_PB9_79202 = price_RULE_PB9_79202 + 9477
			price = price_RULE_PB9_79202
			winPMC.SetPriceModValue("Base Price", price)
			startPrice = price
            AddPricingHistory("Base Price", (price), iUnit, -1, SubUnitTypes.seNoSubUnit, -1, "=", 79202, startPrice, False)
        End If
    End Sub
	
End Class
