' Computes a window's "Base Price" pricing modifier by walking a tree of private routines. Each
' routine either tests the window's properties and calls a deeper routine, or writes a fixed
' amount. Dispatchers split on product type, on frame width bands, and on whether the frame height
' is at most 81.1875. Each of these tests also requires the matching free-entry field to be
' visible. Leaf routines then choose a price from the base jamb depth answer, store it in the
' supplied PriceModContainer under "Base Price" and log it with AddPricingHistory, using the same
' amount as MSRP. Every routine shares one parameter list, so any routine can hand its arguments
' to the next unchanged, and a path where no test matches writes nothing.
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

       ''' <summary>
       ''' Leaf routine that chooses between two flat base prices by jamb depth: 6199 for "5 1/2""
       ''' or "5 3/8"", and 6306 for "7 1/4"" or "6 5/8"". The two answer pairs share no value, so
       ''' at most one block runs per call. Any other answer writes nothing to the container and
       ''' adds no history entry.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77716(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           ' The comparison is on exact text, so the answer must include the trailing inch mark,
           ' which is written as a doubled quote inside the literal.
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               ' The price is reset to zero and then receives a single addition, so the stored
               ' value is exactly the constant on the next line.
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 6199f 
               ' MSRP is set to the same amount as the base price; no markup or factor is applied
               ' at this level.
               dMSRP = dBasePrice 
               ' Every leaf in this class writes under the same "Base Price" key, so the leaf that
               ' the dispatch path reaches decides the value.
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               ' The unit index is passed converted to Single. The record number 79235 differs in
               ' every branch of this file, so the history entry shows which rule produced the
               ' price. The remaining -1 and "=" arguments are the same in every call shown here.
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79235, dMSRP, False) 
           End If 
           ' Deeper jamb pair. Its price is 107 above the shallower pair (6306 against 6199).
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 6306f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79236, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Same structure as the leaf above, with higher amounts: 11027 for the shallow jamb pair
       ''' and 11135 for the deep pair, logged as records 79237 and 79238.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77717(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 11027f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79237, dMSRP, False) 
           End If 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 11135f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79238, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Splits on frame height: a height of at most 81.1875 goes to R77718, and a greater height
       ''' goes to R77719. Both tests also need the height free field to be visible. If that field
       ''' is hidden, neither routine is called and no base price is set.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77381(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           ' 81.1875 is 81 3/16, which a Single holds exactly, so a height of exactly 81.1875
           ' takes this branch and can never also take the next one.
           If (winProps.DV3_FrameHeightValue <= 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) Then 
               Call GeneratePriceMods_PB9_R77718(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           If (winProps.DV3_FrameHeightValue > 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) Then 
               Call GeneratePriceMods_PB9_R77719(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
       End Sub


       ''' <summary>
       ''' Lower-height leaf reached from R77381: 6892 for the shallow jamb pair or 7019 for the
       ''' deep pair, logged as records 79239 and 79240.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77718(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 6892f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79239, dMSRP, False) 
           End If 
           ' A deep jamb at this height adds 127 over the shallow price (7019 against 6892).
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 7019f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79240, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Taller-height leaf: 12177 or 12304 by jamb pair, logged as records 79241 and 79242. For
       ''' example, a height of 81.25 with a "5 3/8"" jamb fails the lower test in R77381 and lands
       ''' here at 12177, not 6892.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77719(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 12177f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79241, dMSRP, False) 
           End If 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 12304f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79242, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Width dispatcher with two bands: a width in (0, 116.1875] goes to R77720, and a width in
       ''' (116.1875, 138.1875] goes to R77721. A width of zero or less, a width above 138.1875, or
       ''' a hidden width field matches neither band, and nothing is priced.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77302(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           ' AndAlso evaluates left to right and stops at the first false part, so IsVisible is
           ' only called once the width is known to be positive.
           If (winProps.DV9_FrameWidthValue > 0f) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 116.1875f) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
               Call GeneratePriceMods_PB9_R77720(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           ' The lower bound here is strict and the upper bound of the first band is inclusive, so
           ' a width of exactly 116.1875 stays in the first band.
           If (winProps.DV9_FrameWidthValue <= 138.1875f) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue > 116.1875f) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
               Call GeneratePriceMods_PB9_R77721(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
       End Sub


       ''' <summary>
       ''' Height dispatcher for the narrower width band. It uses the same 81.1875 split and
       ''' visibility rule as R77381 and leads to R77722 or R77723.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77720(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           If (winProps.DV3_FrameHeightValue <= 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) Then 
               Call GeneratePriceMods_PB9_R77722(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           If (winProps.DV3_FrameHeightValue > 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) Then 
               Call GeneratePriceMods_PB9_R77723(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
       End Sub


       ''' <summary>
       ''' Worked path: width 100, height 80 and answer "6 5/8"" go through R77302, then R77720,
       ''' then this routine. That path sets Base Price and MSRP to 7098 and logs record 79244.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77722(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           ' At width 100 and height 80, a "5 1/2"" answer matches here instead and gives 6990
           ' with record 79243.
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 6990f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79243, dMSRP, False) 
           End If 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 7098f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79244, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Leaf for the narrower band with a tall frame: 11919 or 12027 by jamb pair, logged as
       ''' records 79245 and 79246.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77723(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 11919f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79245, dMSRP, False) 
           End If 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 12027f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79246, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Height dispatcher for the wider band, widths above 116.1875 up to 138.1875. It routes to
       ''' R77724 for a height of at most 81.1875 and to R77725 above that.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77721(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           If (winProps.DV3_FrameHeightValue <= 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) Then 
               Call GeneratePriceMods_PB9_R77724(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           If (winProps.DV3_FrameHeightValue > 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) Then 
               Call GeneratePriceMods_PB9_R77725(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
       End Sub


       ''' <summary>
       ''' Leaf for the wider band with a short frame: 7504 for the shallow pair or 7632 for the
       ''' deep pair, logged as records 79247 and 79248.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77724(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 7504f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79247, dMSRP, False) 
           End If 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 7632f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79248, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Leaf for the wider band with a tall frame: 13326 or 13453, logged as records 79249 and
       ''' 79250. These are the largest base prices in this file.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77725(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 13326f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79249, dMSRP, False) 
           End If 
           If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 13453f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 79250, dMSRP, False) 
           End If 
       End Sub


       ''' <summary>
       ''' Top-level split on product type. ProductTypes values 24, 25 and 26 each route to their
       ''' own routine, and any other type routes nowhere and sets no price. Since iPType holds one
       ''' value, at most one of the three calls runs.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77288(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           ' The enum value is built from its underlying number with CType, so the test depends on
           ' the numbering of ProductTypes rather than on a member name.
           If (winProps.iPType = CType(24,WeltaRia.ProductTypes)) Then 
               Call GeneratePriceMods_PB9_R77305(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           If (winProps.iPType = CType(25,WeltaRia.ProductTypes)) Then 
               Call GeneratePriceMods_PB9_R77306(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           If (winProps.iPType = CType(26,WeltaRia.ProductTypes)) Then 
               Call GeneratePriceMods_PB9_R77307(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
       End Sub


       ''' <summary>
       ''' Four width bands for product type 24: (0, 59.375], (59.375, 70.375], (70.375, 83.375] and
       ''' (83.375, 94.25], routed to R77598 through R77601. A width at or below zero, a width above
       ''' 94.25, or a hidden width field gets no base price from this routine.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77305(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           If (winProps.DV9_FrameWidthValue > 0f) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 59.375f) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
               Call GeneratePriceMods_PB9_R77598(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           ' The parts are ordered differently from the test above, but that does not change the
           ' result. Each upper bound is inclusive and each lower bound exclusive, so a width of
           ' exactly 70.375 falls in this band and 59.375 does not.
           If (winProps.DV9_FrameWidthValue <= 70.375f) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue > 59.375f) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
               Call GeneratePriceMods_PB9_R77599(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           If (winProps.DV9_FrameWidthValue > 70.375f) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 83.375f) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
               Call GeneratePriceMods_PB9_R77600(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
           ' Band edges are all multiples of 1/8, which a Single holds exactly, so boundary widths
           ' compare without rounding.
           If (winProps.DV9_FrameWidthValue > 83.375f) AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (winProps.DV9_FrameWidthValue <= 94.25f) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
               Call GeneratePriceMods_PB9_R77601(wsProps, winProps, gaProps, winPMC, iUnit)
           End If 
       End Sub


       ''' <summary>
       ''' Leaf for the narrowest band. Instead of calling a height dispatcher, it folds the height
       ''' split and jamb depth into one condition per price. The four outcomes are: short and
       ''' shallow 1833, tall and shallow 3521, short and deep 1916, tall and deep 3619, logged as
       ''' records 78191 to 78194.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()>
       Private Sub GeneratePriceMods_PB9_R77598(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As System.Int32)
           Dim dMSRP As Single 
           Dim dBasePrice As Single 
           ' Each side of the OrElse repeats the height and visibility tests with a different jamb
           ' answer. A hidden height field fails both sides, so no price is set even when the
           ' depth matches.
           If ((winProps.DV3_FrameHeightValue <= 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse ((winProps.DV3_FrameHeightValue <= 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 1833f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 78191, dMSRP, False) 
           End If 
           ' Example: height 90 with "5 1/2"" fails the block above because 90 > 81.1875, matches
           ' here, and gives 3521.
           If ((winProps.DV3_FrameHeightValue > 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse ((winProps.DV3_FrameHeightValue > 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 3521f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 78192, dMSRP, False) 
           End If 
           ' Short frame with a deep jamb. The price here is 83 above the short shallow case (1916
           ' against 1833).
           If ((winProps.DV3_FrameHeightValue <= 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse ((winProps.DV3_FrameHeightValue <= 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 1916f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 78193, dMSRP, False) 
           End If 
           ' Last of the four combinations. The height tests are complementary and the jamb pairs
           ' are disjoint, so exactly one of the four blocks runs when the field is visible and
           ' the answer is one of the four listed.
           If ((winProps.DV3_FrameHeightValue > 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse ((winProps.DV3_FrameHeightValue > 81.1875f) AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then 
               dBasePrice = 0.0F 
               dBasePrice = dBasePrice + 3619f 
               dMSRP = dBasePrice 
               winPMC.SetPriceModValue ("Base Price", dBasePrice) 
               AddPricingHistory("Base Price", dBasePrice, CSng(iUnit), -1, CType(-1,WeltaRia.SubUnitTypes), -1, "=", 78194, dMSRP, False) 
           End If 
       End Sub

   End Class
