' Sets a window's "Base Price" price mod from fixed lookup tables keyed on the jamb depth answer,
' the frame height and the frame width. Router methods compare the jamb depth string and pick
' either an exact-size table or a height-band dispatcher, and the dispatcher then picks a
' width-band table. Every leaf method works the same way: each range or pair test that matches
' writes a constant amount into the PriceModContainer under "Base Price" and logs it with
' AddPricingHistory. All of these methods share only the container and the unit number passed down
' the chain. Input that matches no branch at any level leaves Base Price unset and adds no history
' entry.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PricingTable Generation's Subs"

    ''' <summary>
    ''' Prices on frame width alone, using six bands that are open at the bottom and closed at the
    ''' top and together cover (0, 121.9375]. The bands do not overlap, so at most one branch runs
    ''' even though they are not listed in ascending order. A width of zero, a negative width or a
    ''' width above 121.9375 sets nothing. For example, width 65 fails the first two tests, falls in
    ''' (59.375, 70.375] and gives 1700.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61034(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        ' bpSum holds the amount a branch computes, and PriceAmt copies it so the history call
        ' receives both values.
        Dim PriceAmt, bpSum As Single

        ' The lower bound is exclusive and the upper bound inclusive, so a width of exactly 59.375
        ' prices here at 1209 and not in the 1700 band.
        If winProps.DV9_FrameWidthValue > 0.0F AndAlso _
            winProps.DV9_FrameWidthValue <= 59.375F Then

            ' Resetting to zero before adding makes each branch's amount equal its own constant,
            ' not a sum that includes an earlier branch.
            bpSum = 0.0F
            bpSum += 1209
            PriceAmt = bpSum
            ' The container receives the amount under the "Base Price" key. The history call then
            ' logs the same amount with a number that differs in every branch, so the entry shows
            ' which band matched.
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61033, PriceAmt, False)
        End If

        ' This band is tested before the 59.375–70.375 band, but the order does not matter because
        ' no width can satisfy two of these ranges.
        If winProps.DV9_FrameWidthValue > 70.375F AndAlso _
           winProps.DV9_FrameWidthValue <= 83.375F Then

            bpSum = 0.0F
            bpSum += 1296
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61036, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 59.375F AndAlso _
           winProps.DV9_FrameWidthValue <= 70.375F Then

            bpSum = 0.0F
            bpSum += 1700
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61035, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 83.375F AndAlso _
           winProps.DV9_FrameWidthValue <= 94.25F Then

            bpSum = 0.0F
            bpSum += 1919
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61037, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 94.25F AndAlso _
           winProps.DV9_FrameWidthValue <= 102.4375F Then

            bpSum = 0.0F
            bpSum += 2271
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61038, PriceAmt, False)
        End If

        ' This is the top band, so any width above 121.9375 leaves Base Price as it was.
        If winProps.DV9_FrameWidthValue > 102.4375F AndAlso _
           winProps.DV9_FrameWidthValue <= 121.9375F Then

            bpSum = 0.0F
            bpSum += 2538
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61032, PriceAmt, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes on the jamb depth answer to one of two exact-size tables. The test is an exact string
    ''' equality on text that ends in an inch mark (the doubled quote inside the literal). An answer
    ''' with different spacing, or any other depth, calls neither table.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61041(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)
        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' Jamb Depth = 5.375"

            GeneratePriceMods_PB4_R61045(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Both deeper depths share one table, so 6 5/8 and 7 1/4 price the same here.
        If ((winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            ' Jamb Depth = 6.625", 7.25"

            GeneratePriceMods_PB4_R61050(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Table for the 5 3/8 jamb depth that prices only four exact width/height pairs. Each test
    ''' uses = on Single, so a width of 59.4 or a height of 80 matches no branch. The literals are
    ''' binary fractions (59 3/8, 79 3/16), so Single holds them exactly, and a stored value equal
    ''' to that size compares equal without rounding error.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61045(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        Dim PriceAmt, bpSum As Single

        ' Width 59.375 with height 79.1875 gives 1726, and the same width at height 81.1875 gives
        ' 1742 further down.
        If winProps.DV9_FrameWidthValue = 59.375F AndAlso _
           winProps.DV8_FrameHeightValue = 79.1875F Then

            bpSum = 0.0F
            bpSum += 1726
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61240, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue = 70.375F AndAlso _
           winProps.DV8_FrameHeightValue = 79.1875F Then

            bpSum = 0.0F
            bpSum += 1925
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61243, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue = 59.375F AndAlso _
           winProps.DV8_FrameHeightValue = 81.1875F Then

            bpSum = 0.0F
            bpSum += 1742
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61244, PriceAmt, False)
        End If

        ' The four pairs are all different, so at most one of these blocks runs per call.
        If winProps.DV9_FrameWidthValue = 70.375F AndAlso _
           winProps.DV8_FrameHeightValue = 81.1875F Then

            bpSum = 0.0F
            bpSum += 1941
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61245, PriceAmt, False)
        End If

    End Sub

    ''' <summary>
    ''' Same four exact width/height pairs as the 5 3/8 table, here for the deeper jambs. Each
    ''' amount is 24 higher than its counterpart there: 1750 vs 1726, 1949 vs 1925, 1766 vs 1742 and
    ''' 1965 vs 1941.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61050(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        Dim PriceAmt, bpSum As Single

        If winProps.DV9_FrameWidthValue = 59.375F AndAlso _
           winProps.DV8_FrameHeightValue = 79.1875F Then

            bpSum = 0.0F
            bpSum += 1750
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61046, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue = 70.375F AndAlso _
           winProps.DV8_FrameHeightValue = 79.1875F Then

            bpSum = 0.0F
            bpSum += 1949
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61047, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue = 59.375F AndAlso _
           winProps.DV8_FrameHeightValue = 81.1875F Then

            bpSum = 0.0F
            bpSum += 1766
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61130, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue = 70.375F AndAlso _
           winProps.DV8_FrameHeightValue = 81.1875F Then

            bpSum = 0.0F
            bpSum += 1965
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61131, PriceAmt, False)
        End If

    End Sub

    ''' <summary>
    ''' A second jamb-depth router with the same string tests as R61041. It sends 5 3/8 to the
    ''' height-band dispatcher R61053 and the two deeper answers to R61072. An answer that matches
    ''' neither prices nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61052(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)
        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' Jamb Depth = 5.375"

            GeneratePriceMods_PB4_R61053(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            ' Jamb Depth = 6.625", 7.25"

            GeneratePriceMods_PB4_R61072(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Chooses a width table by frame height band: (0, 71.375] goes to R61054, (71.375, 79.1875] to
    ''' R61058 and (79.1875, 81.1875] to R61065. The bands do not overlap, so at most one table
    ''' runs, and a height of zero or less, or above 81.1875, runs none. For example, height 80 goes
    ''' to R61065.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61053(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        ' Unlike the two bands below, this band checks only the height value and not IsVisible of
        ' D8_FrameHeightFree.
        If winProps.DV8_FrameHeightValue > 0.0F AndAlso _
           winProps.DV8_FrameHeightValue <= 71.375F Then

            GeneratePriceMods_PB4_R61054(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' IsVisible(D8_FrameHeightFree) appears twice. Because AndAlso stops at the first false
        ' term, the second call runs only when every earlier term is true, and a false result from
        ' either call skips the band.
        If winProps.DV8_FrameHeightValue > 71.375F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso _
           winProps.DV8_FrameHeightValue <= 79.1875F AndAlso _
           IsVisible(winProps.D8_FrameHeightFree) Then

            GeneratePriceMods_PB4_R61058(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV8_FrameHeightValue > 79.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso _
           winProps.DV8_FrameHeightValue <= 81.1875F AndAlso _
           IsVisible(winProps.D8_FrameHeightFree) Then

            GeneratePriceMods_PB4_R61065(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Width table for heights up to 71.375 at the 5 3/8 depth, with three bands: (0, 59.375],
    ''' (59.375, 70.375] and (70.375, 104.1875]. Each band also needs IsVisible(D9_FrameWidthFree)
    ''' to be true. A width of 90 falls in the broad third band and gives 1588.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61054(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        Dim PriceAmt, bpSum As Single

        ' The upper bound is written first. The order of terms in an AndAlso chain affects only
        ' which terms get evaluated, not which widths match.
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 748
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 62700, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 804
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61055, PriceAmt, False)
        End If

        ' Here one band spans 70.375 to 104.1875, a range the taller-height tables split into
        ' three.
        If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1588
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61056, PriceAmt, False)
        End If

    End Sub

    ''' <summary>
    ''' Width table for heights in (71.375, 79.1875] at the 5 3/8 depth, with six bands up to
    ''' 123.625. The amounts do not rise steadily with width: (83.375, 94.25] gives 1662 but (94.25,
    ''' 104.1875] gives 1588, so a wider frame can price lower.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61058(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        Dim PriceAmt, bpSum As Single

        ' A width of zero or less, or an IsVisible result of false, falls through every block in
        ' this method.
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 736
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 62703, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 804
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 62706, PriceAmt, False)
        End If

        ' A width of 80 lands here and gives 1124, the same amount the next height band's table
        ' gives for that width.
        If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1124
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61060, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1662
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61068, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1588
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61069, PriceAmt, False)
        End If

        ' This is the widest band, so widths above 123.625 set no Base Price.
        If winProps.DV9_FrameWidthValue > 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 123.625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1742
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61070, PriceAmt, False)
        End If

    End Sub

    ''' <summary>
    ''' Width table for heights in (79.1875, 81.1875], with the same band edges as R61058. The two
    ''' narrowest bands price at 772 and 831 instead of 736 and 804, and the four wider bands carry
    ''' identical amounts.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61065(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        Dim PriceAmt, bpSum As Single

        ' For example, a width of 50 at height 80 reaches this block through R61053 and prices at
        ' 772.
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 772
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61064, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 831
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61066, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1124
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61067, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1662
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61061, PriceAmt, False)
        End If

        If winProps.DV9_FrameWidthValue > 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1588
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61062, PriceAmt, False)
        End If

        ' The upper limit of 123.625 matches R61058's, so both taller-height tables stop pricing
        ' at the same width.
        If winProps.DV9_FrameWidthValue > 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 123.625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1742
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61063, PriceAmt, False)
        End If

    End Sub

    ''' <summary>
    ''' Height-band dispatcher for the deeper jambs, with the same band edges as R61053. Heights in
    ''' (0, 71.375] go to R61073, (71.375, 79.1875] to R61077 and (79.1875, 81.1875] to R61084.
    ''' Every band here, including the first, requires IsVisible(D8_FrameHeightFree) to be true.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61072(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        ' If IsVisible returns false, no table runs for any height. The 5 3/8 dispatcher, by
        ' contrast, still prices its lowest band on the height value alone.
        If winProps.DV8_FrameHeightValue > 0.0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso _
           winProps.DV8_FrameHeightValue <= 71.375F AndAlso IsVisible(winProps.D8_FrameHeightFree) Then

            GeneratePriceMods_PB4_R61073(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV8_FrameHeightValue > 71.375F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso _
           winProps.DV8_FrameHeightValue <= 79.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) Then

            GeneratePriceMods_PB4_R61077(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A height above 81.1875 matches no band, so the deeper-jamb path then leaves Base Price
        ' unset.
        If winProps.DV8_FrameHeightValue > 79.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso _
           winProps.DV8_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) Then

            GeneratePriceMods_PB4_R61084(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Three-band width table for the lowest height band at the deeper jambs. Its amounts of 780,
    ''' 842 and 1628 are each higher than the 5 3/8 counterparts of 748, 804 and 1588.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61073(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
                         ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                         ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                         ByVal winPMC As NonCS_Pricing.PriceModContainer, _
             ByVal iUnit As Integer)

        Dim PriceAmt, bpSum As Single

        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 780
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61071, PriceAmt, False)
        End If

        ' A width of 65 here gives 842, against 804 for the same width in R61054.
        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 842
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61074, PriceAmt, False)
        End If

        ' A width of 100 gives 1628 here, against 1588 for the same width in the 5 3/8 low-height
        ' table. Widths above 104.1875 set nothing in this table.
        If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
           winProps.DV9_FrameWidthValue <= 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            bpSum = 0.0F
            bpSum += 1628
            PriceAmt = bpSum
            winPMC.SetPriceModValue("Base Price", bpSum)
            AddPricingHistory("Base Price", bpSum, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 61075, PriceAmt, False)
        End If

    End Sub

#End Region

End Class
