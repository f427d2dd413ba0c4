' Sets the "Base Price" entry of a window's price container from fixed tables chosen by frame
' width, and on one path also by base jamb depth answer and frame height. R61091 picks a table
' family by the jamb depth string, R61092 and R61107 pick a table by height band, and the
' width-table methods test the width against disjoint bands whose lower bound is exclusive and
' upper bound inclusive. The matching band writes one price with SetPriceModValue and logs the
' same value through AddPricingHistory with its own rule number. If no band matches, or the free
' dimension field is not visible, nothing is written.
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

  ''' <summary>
  ''' Width table with six bands from above 0 up to 123.625. Example: a width of 65 fails the first
  ''' block (65 &gt; 59.375), passes the second (59.375 &lt; 65 &lt;= 70.375) and sets 842 with rule
  ''' 61078; later blocks fail their lower bounds. A width of exactly 59.375 stays in the first band
  ''' at 780 because each lower bound is a strict greater-than. Widths of 0 or less, widths above
  ''' 123.625, or an invisible D9_FrameWidthFree write nothing.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61077(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' The ! suffix makes each bound a Single literal; every bound in this class is a multiple of
    ' 1/16, so it is held exactly and a width stored as exactly 59.375 compares equal to it
    ' instead of slipping into the next band.
    If winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      ' IsVisible is tested again here even though the outer condition already required it; the
      ' result is the same, so the inner test only adds the lower bound of the band.
      If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        ' Starting from zero and adding the table constant leaves the price equal to that
        ' constant; dblMult is then set to the same value and passed to the history entry
        ' alongside it.
        dblBasePrice = 0
        dblBasePrice += 780
        dblMult = dblBasePrice
        ' Bands do not overlap, so at most one SetPriceModValue call for "Base Price" runs per
        ' invocation and the order of the blocks does not change the result.
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        ' Rule number 61076 identifies this band in the pricing history; each band in every table
        ' passes a different number, so the history shows which band matched.
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61076, dblMult, False)
      End If
    End If
    ' Second band (59.375, 70.375]. Here the outer test supplies the lower bound and the inner
    ' test the upper bound, the reverse of the first block; the band is the same either way.
    If winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 842
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61078, dblMult, False)
      End If
    End If
    ' Example: width 83.375 matches here and sets 1154 with rule 61079, while 83.4375 moves to the
    ' next band at 1684.
    If winProps.DV9_FrameWidthValue > 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1154
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61079, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue > 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1684
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61087, dblMult, False)
      End If
    End If
    ' Example: width 100 passes 100 > 94.25 and 100 <= 104.1875, setting 1628 with rule 61081.
    If winProps.DV9_FrameWidthValue > 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1628
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61081, dblMult, False)
      End If
    End If
    ' The top band ends at 123.625 inclusive; a width of 123.625 prices at 1790, and 123.6875
    ' falls through every block so no base price is set.
    If winProps.DV9_FrameWidthValue > 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 123.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1790
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61082, dblMult, False)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same six width bands as R61077, each with its own rule number. Prices match R61077 except in
  ''' the first two bands, where they are 781 and 841 in place of 780 and 842. Example: width 100
  ''' lands in (94.25, 104.1875] and sets 1628 with rule 61088.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61084(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 781
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61083, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 841
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61085, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue > 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1154
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61086, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue > 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1684
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61080, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue > 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1628
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61088, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue > 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue <= 123.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1790
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61089, dblMult, False)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Chooses the table family by the base jamb depth answer. The doubled quote inside each literal
  ''' is the language's escape for one double-quote character, so the text compared is the fraction
  ''' followed by an inch mark. An answer matching none of the three listed values calls nothing and
  ''' leaves the base price unset on this path.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61091(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
      GeneratePriceMods_PB4_R61092(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Two depth answers share one table family, so "6 5/8"" and "7 1/4"" are priced identically.
    If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
      GeneratePriceMods_PB4_R61107(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Splits by frame height into (0, 79.1875] for R61093 and (79.1875, 81.1875] for R61101.
  ''' Example: height 80 goes to R61101, while height 79.1875 goes to R61093. Heights of 0 or less,
  ''' heights above 81.1875, or an invisible D8_FrameHeightFree reach no width table, so nothing is
  ''' written.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61092(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV8_FrameHeightValue > 0! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      If winProps.DV8_FrameHeightValue <= 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
        GeneratePriceMods_PB4_R61093(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
    End If
    If winProps.DV8_FrameHeightValue > 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      If winProps.DV8_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
        GeneratePriceMods_PB4_R61101(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Width table for the lower height band with the first jamb depth. Its first four bands match
  ''' R61077, but it then splits at 102.4375 and ends at 121.9375, so a width of 122 writes nothing
  ''' here even though R61077 accepts up to 123.625. Example: width 110 is in (102.4375, 121.9375]
  ''' and sets 2511 with rule 61098.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61093(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1172
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61090, dblMult, False)
      End If
    End If
    ' Each outer test here is only an upper bound and would also accept narrower widths; the inner
    ' lower bound keeps a width already priced by the block above from being priced again.
    If winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1261
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61094, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1675
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61095, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1894
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61096, dblMult, False)
      End If
    End If
    ' Example: width 100 passes 100 <= 102.4375 and 100 > 94.25, setting 2244 with rule 61104.
    If winProps.DV9_FrameWidthValue <= 102.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 2244
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61104, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 121.9375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 102.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 2511
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61098, dblMult, False)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same bands and order of tests as R61093, used for heights in (79.1875, 81.1875]. Only the
  ''' first two prices differ, 1184 and 1271 against 1172 and 1261; from 70.375 upward the prices
  ''' equal those of R61093, and every band has its own rule number.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61101(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1184
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61099, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1271
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61100, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1675
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61102, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1894
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61103, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 102.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 2244
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61097, dblMult, False)
      End If
    End If
    ' Example: width 121.9375 still matches because the upper bound is inclusive and sets 2511
    ' with rule 61105; anything wider writes nothing.
    If winProps.DV9_FrameWidthValue <= 121.9375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 102.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 2511
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61105, dblMult, False)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Height split for the "6 5/8"" and "7 1/4"" answers, using the same two height bands as R61092:
  ''' (0, 79.1875] goes to R61108 and (79.1875, 81.1875] to R61120. A height outside both bands, or
  ''' an invisible D8_FrameHeightFree, leaves the base price unset.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61107(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV8_FrameHeightValue > 0! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      If winProps.DV8_FrameHeightValue <= 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
        GeneratePriceMods_PB4_R61108(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
    End If
    If winProps.DV8_FrameHeightValue > 79.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      If winProps.DV8_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
        GeneratePriceMods_PB4_R61120(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Width table for the lower height band with the deeper jambs, banded like R61093. Each price is
  ''' 23 to 27 above the matching R61093 price: 1197 against 1172, 1284 against 1261, 1700 against
  ''' 1675, 1919 against 1894, 2271 against 2244 and 2538 against 2511.
  ''' </summary>
  <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R61108(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1197
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61106, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1284
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61109, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1700
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61110, dblMult, False)
      End If
    End If
    ' Example: width 90 exceeds the upper bounds 59.375, 70.375 and 83.375 checked by the blocks
    ' above, and here satisfies 90 <= 94.25 and 90 > 83.375, so 1919 is set with rule 61117.
    If winProps.DV9_FrameWidthValue <= 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 1919
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61117, dblMult, False)
      End If
    End If
    If winProps.DV9_FrameWidthValue <= 102.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 2271
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61118, dblMult, False)
      End If
    End If
    ' The last band (102.4375, 121.9375] sets 2538 with rule 61119; widths above 121.9375 match no
    ' block in this table.
    If winProps.DV9_FrameWidthValue <= 121.9375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      If winProps.DV9_FrameWidthValue > 102.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
        Dim dblMult As Single = 0
        Dim dblBasePrice As Single = 0
        dblBasePrice = 0
        dblBasePrice += 2538
        dblMult = dblBasePrice
        winPMC.SetPriceModValue("Base Price", dblBasePrice)
        AddPricingHistory("Base Price", dblBasePrice, iUnit, -1, -1, -1, "=", 61119, dblMult, False)
      End If
    End If
  End Sub

End Class
