' Sets a window's "Base Price" price modifier by walking a fixed decision tree over its frame
' width, then its frame height, then its base jamb depth answer. Entry methods split the frame
' width into ranges and hand off to a height splitter, and each height splitter hands off to a
' leaf. Each leaf writes one constant into the shared PriceModContainer and logs the same value
' through AddPricingHistory. The ranges within a level do not overlap, and the leaf conditions
' exclude each other, so one call writes "Base Price" at most once. When no branch matches, the
' container is left as it was.
Imports ZALDETIA.DataObjectLibrary
Imports ZALDETIA.DataLayer
Imports WeltaRia
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Routes to one of four width buckets: (0, 89.125], (89.125, 105.625], (105.625, 125.125] and
    ''' (125.125, 141.5]. Each boundary value goes to the lower bucket because the upper test is
    ''' "&lt;=". For example, a width of exactly 105.625 goes to R77361. A width of 0 or less, a
    ''' width above 141.5, or a frame width that IsVisible rejects matches no bucket, and no price
    ''' is set. The four If blocks are tested in turn, but at most one of them can match.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77348(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The visibility test appears twice in this condition, which changes nothing because
        ' AndAlso only needs it true once. The lower bound "> 0" keeps zero and negative widths
        ' out of this first bucket.
        If ((winProps.DV9_FrameWidthValue <= 89.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77360(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This bucket is open at 89.125 and closed at 105.625, so it begins where the first bucket
        ' ends and does not overlap it.
        If ((winProps.DV9_FrameWidthValue > 89.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 105.625) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77361(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This bucket is open at 105.625 and closed at 125.125.
        If ((winProps.DV9_FrameWidthValue > 105.625) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 125.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77362(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This is the widest bucket, from just above 125.125 up to 141.5 inclusive. Nothing in
        ' this method handles widths above 141.5.
        If ((winProps.DV9_FrameWidthValue > 125.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 141.5) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77363(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits the narrowest width bucket on frame height at 81.1875. A height of exactly 81.1875
    ''' takes the lower branch (R77686). If IsVisible rejects the free height, neither branch runs
    ''' and Base Price is not written.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77360(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Height has no lower bound here, so zero or negative heights still reach the lower-height
        ' leaf whenever the height field is visible.
        If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77686(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This strict ">" makes the two height branches mutually exclusive, so only one leaf runs.
        If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77687(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the narrowest width and the lower height. It sets Base Price to 3557 for the "5
    ''' 1/2"" or "5 3/8"" jamb depth answers, and to 3655 for "6 5/8"" or "7 1/4"".
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77686(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        ' The answer is matched as an exact string, including the doubled quote that stands for a
        ' literal inch mark. Any other spelling, or any other depth, matches neither block, so
        ' Base Price stays at whatever value it already had.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            ' dResults is reset to zero and then the constant is added, so the final value is
            ' exactly the table constant. For example, 0 + 3557 = 3557.
            dResults = 0.0
            dResults += 3557
            ' dPriorValue is copied after the addition, so the history entry gets the same number
            ' twice, as both result and prior value.
            dPriorValue = dResults
            ' Setting the value with SetPriceModValue replaces any earlier Base Price in this
            ' container rather than adding to it.
            winPMC.SetPriceModValue("Base Price", dResults)
            ' The history entry pairs the "=" operation with the rule number 79147 and the unit
            ' index passed in. The -1 arguments and the False flag are the same in every leaf.
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79147, dPriorValue, False)
        End If
        ' Cannot run in the same call as the block above, because one answer string cannot equal
        ' values from both pairs. A trailing comparison in one block therefore never overwrites
        ' the other.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 3655
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79148, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the narrowest width and heights above 81.1875. Base Price is 6341 for the 5 1/2 or
    ''' 5 3/8 inch answers and 6439 for the 6 5/8 or 7 1/4 inch answers.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77687(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        ' Uses the same exact string matching as the other leaves, so an unrecognised depth answer
        ' leaves the price untouched.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dResults = 0.0
            dResults += 6341
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79149, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 6439
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79150, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height splitter for widths above 89.125 and up to 105.625. Worked example: width 100, height
    ''' 80 and answer "5 1/2"" pass through R77348, then here, then R77688, giving a Base Price of
    ''' 3827.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77361(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77688(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77689(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the second width bucket and the lower height. The values are 3827 and 3935, and the
    ''' history ids are 79151 and 79152.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77688(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        ' The 5 1/2 and 5 3/8 inch answers share one price. Only the 6 5/8 and 7 1/4 inch pair
        ' reaches the higher value.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dResults = 0.0
            dResults += 3827
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79151, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 3935
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79152, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the second width bucket and heights above 81.1875. The values are 6853 and 6960,
    ''' and each is logged under its own rule id.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77689(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        ' As in every leaf, dResults is a Single. Whole constants of this size are held exactly,
        ' so the value stored equals the literal.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dResults = 0.0
            dResults += 6853
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79153, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 6960
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79154, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height splitter for widths above 105.625 and up to 125.125. It uses the same 81.1875 split
    ''' and the same visibility rule as the other splitters.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77362(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77690(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77691(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the third width bucket and the lower height. Base Price is 4469 or 4577.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77690(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        ' A null or empty answer string fails both comparisons, so this leaf then writes nothing.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dResults = 0.0
            dResults += 4469
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79155, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 4577
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79156, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the third width bucket and heights above 81.1875. Base Price is 7936 or 8043.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77691(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dResults = 0.0
            dResults += 7936
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79157, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 8043
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79158, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height splitter for the widest bucket, above 125.125 and up to 141.5. The call to R77693
    ''' applies only to heights strictly above 81.1875.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77363(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77692(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77693(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the widest bucket and the lower height. Base Price is 5640 for the 5 1/2 and 5 3/8
    ''' pair and 5767 for the 6 5/8 and 7 1/4 pair.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77692(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dResults = 0.0
            dResults += 5640
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79159, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 5767
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79160, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the widest bucket and heights above 81.1875. It holds the highest prices in this
    ''' tree, 9349 and 9477.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77693(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        ' The structure matches the other leaves: reset to zero, add the constant, copy it as the
        ' prior value, store it, then log it.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dResults = 0.0
            dResults += 9349
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79161, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 9477
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79162, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' A second, separate width tree with two buckets: (0, 116.1875] and (116.1875, 138.1875]. It
    ''' writes to the same "Base Price" key, so whichever tree runs last on a container decides the
    ''' final value. Widths of 0 or less, or above 138.1875, set nothing here.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77298(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The bound checks are written in the reverse order of R77348, but under AndAlso the
        ' result is the same. The repeated visibility call does not change the outcome.
        If ((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 116.1875) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77694(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A width of exactly 116.1875 fails this strict ">" and is handled by the first bucket
        ' above.
        If ((winProps.DV9_FrameWidthValue > 116.1875) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 138.1875) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77695(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits the first bucket of the second tree on height at 81.1875. It follows the same
    ''' inclusive-lower rule as the other splitters.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77694(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77696(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77697(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for widths up to 116.1875 and the lower height. Base Price is 5003 or 5111.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77696(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        ' The pair is listed as 5 3/8 then 5 1/2 here. The order inside OrElse does not affect
        ' which answers match.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dResults = 0.0
            dResults += 5003
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79163, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 5111
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79164, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for widths up to 116.1875 and heights above 81.1875. Base Price is 8871 or 8979, logged
    ''' as rule 79165 or 79166.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77697(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dResults = 0.0
            dResults += 8871
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79165, dPriorValue, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 8979
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79166, dPriorValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height splitter for widths above 116.1875 and up to 138.1875 in the second tree. The lower
    ''' branch leads to R77698, and heights above 81.1875 go to R77699.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77695(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77698(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77699(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the upper width bucket of the second tree and the lower height. Base Price is 5356
    ''' for the 5 3/8 and 5 1/2 pair.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77698(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dResults As Single
        Dim dPriorValue As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dResults = 0.0
            dResults += 5356
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79167, dPriorValue, False)
        End If
        ' The 6 5/8 or 7 1/4 inch answers give 5483, logged under rule 79168. Any other answer
        ' leaves the container unchanged.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dResults = 0.0
            dResults += 5483
            dPriorValue = dResults
            winPMC.SetPriceModValue("Base Price", dResults)
            AddPricingHistory("Base Price", dResults, iUnit, -1, -1, -1, "=", 79168, dPriorValue, False)
        End If
    End Sub

End Class
