' Turns a window's frame width, frame height and jamb depth answer into one "Base Price" amount by
' walking fixed lookup tables. Router methods test the jamb depth text or a frame height band and
' pass every argument unchanged to a width table. Each width table tests bands of the form lower <
' width <= upper. Because the bands do not overlap, at most one band fires per call, and that band
' both sets "Base Price" on the shared PriceModContainer and records the same amount through
' AddPricingHistory with a number of its own. A width or height at or below zero, above a table's
' last bound, or outside every tested text or band sets no price, and the caller gets no signal
' that nothing was set.
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing


#Region "Window Pricing Score Functions" 'AA35
    ''' <summary>
    ''' Width-only table for frame widths from just above 0 up to 121.9375, in six bands priced
    ''' 1116, 1185, 1551, 1958, 2169 and 2397. It reads no height and no jamb depth. For example, a
    ''' width of 65 with the free width visible falls in (59.375, 70.375] and sets 1185. A width of
    ''' 130 matches no band and makes no call at all.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59529(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' The lowest band does not check the visibility of D9_FrameWidthFree, unlike every later
        ' band here, so a small width is priced even when that value is hidden. A width of exactly
        ' 59.375 lands here because the upper bound is inclusive.
        If winProps.DV9_FrameWidthValue > 0 AndAlso winProps.DV9_FrameWidthValue <= 59.375 Then
            ' Starts at zero and gets a single constant added, so the result is exactly the table
            ' amount for this band.
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1116
            ' Held separately so the history call receives both the computed amount and the final
            ' amount. They are equal here because nothing changes the value between these lines.
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            ' The history entry repeats the price and uses "=" as its operator text. It passes
            ' NotSet as the sub-unit type with -1 in the neighbouring slots, and ends with this
            ' band's own number, so each band's entry can be told apart.
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59527, lPriceModValueFinal, False)
        End If




        ' From here on each band also requires IsVisible on D9_FrameWidthFree. If that value is
        ' hidden, any width above 59.375 gets no Base Price from this method. The exclusive lower
        ' bound meets the inclusive upper bound above, so 59.375 is priced once only.
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1185
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59526, lPriceModValueFinal, False)
        End If




        ' For example, a width of 80 with the free width visible falls in (70.375, 83.375] and
        ' sets 1551.
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1551
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59525, lPriceModValueFinal, False)
        End If




        ' For example, a width of 90 with the free width visible falls in (83.375, 94.25] and sets
        ' 1958.
        If winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1958
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59524, lPriceModValueFinal, False)
        End If




        ' For example, a width of 100 with the free width visible falls in (94.25, 102.4375] and
        ' sets 2169.
        If winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 2169
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59523, lPriceModValueFinal, False)
        End If




        ' This is the last band. A width above 121.9375 falls through with nothing set or
        ' recorded.
        If winProps.DV9_FrameWidthValue > 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 121.9375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 2397
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59522, lPriceModValueFinal, False)
        End If

    End Sub

    ''' <summary>
    ''' Chooses a width table by frame height: (0, 79.1875] goes to R59538 and (79.1875, 81.1875]
    ''' goes to R59545. Unlike the jamb-depth routers below, it does not test the visibility of
    ''' D8_FrameHeightFree. A height of 0 or above 81.1875 calls neither table.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59531(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' A height of exactly 79.1875 takes this branch and not the next, because the bound is
        ' inclusive here and exclusive below.
        If winProps.DV8_FrameHeightValue > 0 AndAlso winProps.DV8_FrameHeightValue <= 79.1875 Then
            GeneratePriceMods_PB4_R59538(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso winProps.DV8_FrameHeightValue <= 81.1875 Then
            GeneratePriceMods_PB4_R59545(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Width table for the lower height band. It uses the same bounds as R59529, with prices 1129,
    ''' 1198, 1574, 1983, 2196 and 2424. For example, a width of 100 with the free width visible
    ''' falls in (94.25, 102.4375] and sets 2196.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59538(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' As in the other wide tables, the first band skips the width visibility check, so widths
        ' up to 59.375 always get 1129.
        If winProps.DV9_FrameWidthValue > 0 AndAlso winProps.DV9_FrameWidthValue <= 59.375 Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1129
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59537, lPriceModValueFinal, False)
        End If




        ' Needs D9_FrameWidthFree visible. A hidden width of, say, 65 gets no Base Price from this
        ' table.
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1198
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59536, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1574
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59535, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1983
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59534, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 2196
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59533, lPriceModValueFinal, False)
        End If




        ' Top band. A width above 121.9375 matches nothing here.
        If winProps.DV9_FrameWidthValue > 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 121.9375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 2424
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59532, lPriceModValueFinal, False)
        End If

    End Sub

    ''' <summary>
    ''' Width table for heights in (79.1875, 81.1875], with the same bounds and prices 1141, 1208,
    ''' 1574, 1983, 2196 and 2424. Only the first two bands differ from R59538, so crossing the
    ''' 79.1875 height line changes the price only for widths up to 70.375. For example, a width of
    ''' 65 moves from 1198 to 1208.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59545(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' For example, a width of 50 lands here and sets 1141 even if the free width is hidden.
        If winProps.DV9_FrameWidthValue > 0 AndAlso winProps.DV9_FrameWidthValue <= 59.375 Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1141
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59544, lPriceModValueFinal, False)
        End If




        ' For example, a width of 65 with the free width visible sets 1208. The price is 10 more
        ' than the same width in the lower height table.
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1208
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59543, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1574
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59542, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 1983
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59541, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 2196
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59540, lPriceModValueFinal, False)
        End If




        ' Top band. A width above 121.9375 leaves Base Price unset for this height band.
        If winProps.DV9_FrameWidthValue > 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 121.9375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 2424
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59539, lPriceModValueFinal, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes by the jamb depth answer text. "5 3/8"" selects R59978, and either "6 5/8"" or "7
    ''' 1/4"" selects R59989. The test is a whole-string equality, so any other answer, including
    ''' one with different spacing, prices nothing through this route.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59977(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' The doubled quote inside the literal is VB's escape, so the text compared is 5 3/8
        ' followed by one inch mark.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB4_R59978(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' Both deeper jambs share one height router. This test cannot be true together with the
        ' one above, so at most one router runs.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB4_R59989(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Height router for the 5 3/8 jamb. It uses the same height bounds as R59531, but each branch
    ''' also requires D8_FrameHeightFree to be visible, so a hidden height prices nothing through
    ''' this path.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59978(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59979(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' The upper bound is written first, but this is the same band, (79.1875, 81.1875], as in
        ' the other height routers.
        If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59984(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Width table for the 5 3/8 jamb at heights up to 79.1875. It has four bands ending at 50.25,
    ''' priced 620, 663.5, 871.5 and 979. Traced example: jamb "5 3/8"", height 75 and width 40,
    ''' both visible, go through R59977 and R59978 to here, and 38.3125 &lt; 40 &lt;= 44.8125 sets
    ''' 871.5. A width of 51 sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59979(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' Unlike the 121.9375 tables, the first band here also checks visibility, so a hidden
        ' width leaves Base Price unset at every size.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 620
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59976, lPriceModValueFinal, False)
        End If




        ' For example, a width of 35 with the free width visible falls in (32.8125, 38.3125] and
        ' sets 663.5.
        If winProps.DV9_FrameWidthValue > 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 663.5
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59980, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 871.5
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59981, lPriceModValueFinal, False)
        End If




        ' Top band. A width above 50.25 gets no price from this narrower table.
        If winProps.DV9_FrameWidthValue > 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 50.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 979
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59982, lPriceModValueFinal, False)
        End If

    End Sub

    ''' <summary>
    ''' Width table for the 5 3/8 jamb at heights in (79.1875, 81.1875], priced 625, 669.5, 871.5
    ''' and 979. From a width above 38.3125 upward the amounts equal those in R59979, so the taller
    ''' height raises only the two narrowest bands, by 5 and 6.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59984(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' For example, a width of 30 with the free width visible sets 625.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 625
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59983, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 669.5
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59985, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 871.5
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59986, lPriceModValueFinal, False)
        End If




        ' Top band. Above 50.25 nothing is set.
        If winProps.DV9_FrameWidthValue > 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 50.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 979
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59987, lPriceModValueFinal, False)
        End If

    End Sub

    ''' <summary>
    ''' Height router shared by the 6 5/8 and 7 1/4 jambs. It uses the same visibility-checked
    ''' height bands as R59978, so both depths get identical prices for the same size.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59989(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' Heights up to and including 79.1875 with the free height visible go to R59990. A hidden
        ' height matches neither branch.
        If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59990(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' A height of 80 with the free height visible takes this branch. A height of 82 takes
        ' neither.
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            GeneratePriceMods_PB4_R59995(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Width table for the deeper jambs at heights up to 79.1875, priced 631.5, 676, 883 and 991.5.
    ''' Each amount sits above its R59979 counterpart by 11.5, 12.5, 11.5 and 12.5 in turn. For
    ''' example, a width of 40 gives 883 here against 871.5 for the 5 3/8 jamb.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59990(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' Every band here, the first included, requires D9_FrameWidthFree to be visible.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 631.5
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59988, lPriceModValueFinal, False)
        End If




        If winProps.DV9_FrameWidthValue > 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 676
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59991, lPriceModValueFinal, False)
        End If




        ' For example, a width of 44.8125 is still in this band, because the upper bound is
        ' inclusive, and sets 883.
        If winProps.DV9_FrameWidthValue > 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 883
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59997, lPriceModValueFinal, False)
        End If




        ' Top band. A width above 50.25 sets no Base Price and records no history.
        If winProps.DV9_FrameWidthValue > 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 50.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim lPriceMultiplier As Single = 0.0F
            lPriceMultiplier += 991.5
            Dim lPriceModValueFinal As Single = lPriceMultiplier
            'D, Construction-Frame-Frame Width-Frame Width Free, ROUGH   
            'Tree 1 Model Version 24.0, A20   
            winPMC.SetPriceModValue("Base Price", lPriceMultiplier)
            AddPricingHistory("Base Price", lPriceMultiplier, iUnit, -1, WeltaRia.SubUnitTypes.NotSet, -1, "=", 59993, lPriceModValueFinal, False)
        End If

    End Sub


#End Region 'Window Pricing Score Functions


End Class
