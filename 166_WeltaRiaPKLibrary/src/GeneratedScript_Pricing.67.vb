' Picks a window's base price from lookup tables keyed by jamb depth, frame height and frame
' width. The entry method matches the jamb depth answer text and passes control to one of two
' height dispatchers. Each height dispatcher routes to one of three width tables according to the
' frame height band. A width table compares the frame width against fixed bands of the form lower
' < width <= upper, and the one band that matches writes its constant under "Base Price" in the
' given PriceModContainer and records the same value through AddPricingHistory for unit iUnit.
' Inputs outside every band, or with the free height or width field not visible, fall through and
' no base price is written.
Partial Public Class GeneratedScript_Pricing
    Inherits PKLibrary.NonCS_Pricing


    ''' <summary>
    ''' Entry point for this price group. It selects the height dispatcher by jamb depth. For
    ''' example, "6 5/8""" with height 75 and width 90 goes to R61193, then to R61198 because 75 is
    ''' in (71.375, 79.1875], and then to the 1684 band because 90 is in (83.375, 94.25].
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61176(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The comparison is an exact string match, so the answer text must carry the doubled-quote
        ' inch mark exactly as written. Text that differs even in spacing matches neither If, and
        ' the call ends without setting a price.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB4_R61134(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The two deeper jambs share one set of tables. The answer strings are distinct, so at
        ' most one of the two Ifs in this method can run.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB4_R61193(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub


    ''' <summary>
    ''' Height dispatcher for the 5 3/8" jamb. Its bands are (0, 71.375], (71.375, 79.1875] and
    ''' (79.1875, 81.1875]. Each lower bound is exclusive and each upper bound inclusive, so a
    ''' height that sits exactly on a breakpoint, such as 71.375, goes to the lower band.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61134(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' A height of zero or less fails the first test, so such a window gets no base price from
        ' this group.
        If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R61174(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV8_FrameHeightValue > 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R61181(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This is the top height band. Heights above 81.1875 match nothing here and leave the
        ' container without a base price from this method.
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R61187(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub


    ''' <summary>
    ''' Width table for the shortest height band on the 5 3/8" jamb. It has only three bands: 746,
    ''' 804 and 1588. The last band covers all of (70.375, 104.1875] with a single price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61174(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' sBaseName receives a copy of the total and is passed to AddPricingHistory along with
        ' dTotal. Both are Single, so the copy holds the same value.
        Dim sBaseName As Single
        Dim dTotal As Single
        ' Worked example: a width of exactly 59.375 satisfies <= and prices at 746. A width of
        ' 59.5 fails here and falls to the next band at 804.
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' dTotal is reset in every band. This keeps a band's price from stacking on a value
            ' left by an earlier band in the same call, even though the width bands are disjoint.
            dTotal = 0
            dTotal = dTotal + 746
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61177, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 804
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61178, sBaseName, False)
        End If
        ' This is the widest band in this table. Widths above 104.1875 match no band here, so
        ' nothing is written to winPMC or to the history.
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1588
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 60974, sBaseName, False)
        End If
    End Sub


    ''' <summary>
    ''' Width table for heights in (71.375, 79.1875] on the 5 3/8" jamb. It splits the widths into
    ''' six bands with breakpoints at 59.375, 70.375, 83.375, 94.25, 104.1875 and 123.625.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61181(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sBaseName As Single
        Dim dTotal As Single
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 746
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61180, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 804
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 60977, sBaseName, False)
        End If
        ' Worked example: a width of 80 is greater than 70.375 and at most 83.375. The band writes
        ' 1124 as the base price and logs it with its own fixed number, 60978.
        If winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1124
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 60978, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1662
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61201, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1588
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61191, sBaseName, False)
        End If
        ' This is the top width band. It extends this table beyond 104.1875, the upper limit of
        ' the shortest-height table. Widths above 123.625 get no base price.
        If winProps.DV9_FrameWidthValue <= 123.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1742
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61251, sBaseName, False)
        End If
    End Sub


    ''' <summary>
    ''' Width table for heights in (79.1875, 81.1875] on the 5 3/8" jamb. Its breakpoints are the
    ''' same as in R61181. Only the two narrowest bands differ in price, 768 and 827 instead of 746
    ''' and 804, and the history numbers differ as well.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61187(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sBaseName As Single
        Dim dTotal As Single
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 768
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 60982, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 827
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61188, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1124
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61189, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1662
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61190, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1588
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 60980, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 123.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1742
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61252, sBaseName, False)
        End If
    End Sub


    ''' <summary>
    ''' Height dispatcher for the 6 5/8" and 7 1/4" jambs. It uses the same three height breakpoints
    ''' as R61134 but routes to the deeper-jamb width tables R61194, R61198 and R61204.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61193(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Like the two bands below and every band on the 5 3/8" path, this band requires
        ' the free height field to be visible. A hidden height matches no band here.
        If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R61194(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV8_FrameHeightValue > 71.375 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R61198(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Heights above 81.1875 fall through here just as they do on the 5 3/8" path.
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R61204(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub


    ''' <summary>
    ''' Width table for the shortest height band on the deeper jambs. It has the same three-band
    ''' layout as R61174, with prices 776, 835 and 1628.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61194(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sBaseName As Single
        Dim dTotal As Single
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 776
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61192, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 835
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61195, sBaseName, False)
        End If
        ' One price covers every width in (70.375, 104.1875]. Anything wider gets no base price
        ' from this table.
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1628
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61196, sBaseName, False)
        End If
    End Sub


    ''' <summary>
    ''' Width table for the middle height band on the deeper jambs. It has six bands with the same
    ''' breakpoints as R61181, priced 776, 835, 1154, 1684, 1628 and 1790.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61198(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sBaseName As Single
        Dim dTotal As Single
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 776
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61197, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 835
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61205, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1154
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61206, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1684
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61207, sBaseName, False)
        End If
        ' Worked example: a width of 100 is greater than 94.25 and at most 104.1875. This band
        ' sets 1628 and logs it with 61208.
        If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1628
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61208, sBaseName, False)
        End If
        ' The top width band ends at 123.625 inclusive. Widths above that leave the base price
        ' unset for this call.
        If winProps.DV9_FrameWidthValue <= 123.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1790
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61254, sBaseName, False)
        End If
    End Sub


    ''' <summary>
    ''' Width table for the tallest height band on the deeper jambs. It matches R61198 except for
    ''' the two narrowest bands, which are priced 788 and 849, and the history numbers also differ.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R61204(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sBaseName As Single
        Dim dTotal As Single
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 788
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61203, sBaseName, False)
        End If
        ' Conditions are written with the upper bound first, but the band is still the interval
        ' (59.375, 70.375]. A width of 70.375 lands here and not in the 1154 band.
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 849
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61199, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1154
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61200, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1684
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 60979, sBaseName, False)
        End If
        If winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1628
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61202, sBaseName, False)
        End If
        ' This is the last band in the file. Each band in each table writes the base price and its
        ' history entry through the same two-call pair, so a new band must repeat both calls to
        ' keep the container and the history in step.
        If winProps.DV9_FrameWidthValue <= 123.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            dTotal = 0
            dTotal = dTotal + 1790
            sBaseName = dTotal
            winPMC.SetPriceModValue("Base Price", dTotal)
            AddPricingHistory("Base Price", dTotal, iUnit, -1, -1, -1, "=", 61253, sBaseName, False)
        End If
    End Sub


End Class
