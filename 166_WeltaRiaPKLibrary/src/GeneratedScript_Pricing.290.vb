' Computes pricing modifiers for one unit by walking a tree of rule methods. Dispatcher methods
' test the product type, frame width or paint answers on winProps and call deeper methods; leaf
' methods store a fixed amount into winPMC with SetPriceModValue and log it with
' AddPricingHistory. Every method takes the same five arguments and passes them on unchanged, and
' wsProps and gaProps are only forwarded, never read, in this file. Each price bracket is open
' below and closed above, so at most one bracket in a method fires, and a value outside every
' bracket leaves that modifier unset by the method. The last step of the paint dispatcher reads a
' modifier back from winPMC and scales it, so its result depends on what was stored before it
' runs.
Partial Public Class GeneratedScript_Pricing : Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets Base Price from frame width: 9729 for widths above 0 up to 116.4375, and 10349 above
    ''' that up to 138.4375. A width of 0 or less, a width above 138.4375, or a width field that
    ''' IsVisible rejects sets no Base Price here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77802(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 
        dim fltFormulaResults as single
        dim fltTempVal as single
        ' The lower bound is strict and the upper bound inclusive, so a width of exactly 116.4375
        ' lands in this bracket and not in the next one.
        if ( winProps.DV9_FrameWidthValue > 0.00 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 116.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 9729
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            ' The same amount goes to history twice, as the value and as the formula result,
            ' tagged "="; compare the "x" entry at the end of the file, where the two differ.
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78890, fltFormulaResults, False) 
        End If
        ' Example: a width of 120 fails the first test because 120 > 116.4375, then passes this
        ' one, giving 10349.
        if ( winProps.DV9_FrameWidthValue > 116.4375 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 138.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 10349
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78891, fltFormulaResults, False) 
        End If
    End Sub

    ''' <summary>
    ''' Routes to the width table for the unit's product type. The three type tests exclude each
    ''' other, so at most one table runs, and any other type gets no Base Price from this branch.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77796(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        if winProps.iPType = CType(24,ProductTypes) then
            GeneratePriceMods_PB9_R77797(wsProps, winProps, gaProps, winPMC, iUnit)
        end if
        if winProps.iPType = CType(25,ProductTypes) then
            GeneratePriceMods_PB9_R77798(wsProps, winProps, gaProps, winPMC, iUnit)
        end if
        if winProps.iPType = CType(26,ProductTypes) then
            GeneratePriceMods_PB9_R77799(wsProps, winProps, gaProps, winPMC, iUnit)
        end if
    End Sub

    ''' <summary>
    ''' Width table for product type 24, reached from GeneratePriceMods_PB9_R77796. Its brackets
    ''' stop at 83.375, so a wider frame sets no Base Price here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77797(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        dim fltFormulaResults as single
        dim fltTempVal as single
        if ( winProps.DV9_FrameWidthValue > 0.00 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 4376
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78887, fltFormulaResults, False) 
        End If
        ' Example: a width of 65 fails the first bracket and matches this one, giving 4778; a
        ' width of exactly 70.375 also matches here.
        if ( winProps.DV9_FrameWidthValue > 59.375 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 4778
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78888, fltFormulaResults, False) 
        End If
        if ( winProps.DV9_FrameWidthValue > 70.375 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 5674
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78889, fltFormulaResults, False) 
        End If
    End Sub

    ''' <summary>
    ''' Width table for product type 25: 7154 up to 91.625, 7693 up to 102.625 and 8658 up to
    ''' 122.125, each bracket open below and closed above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77798(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        dim fltFormulaResults as single
        dim fltTempVal as single
        if ( winProps.DV9_FrameWidthValue > 0.00 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 91.625) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 7154
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78884, fltFormulaResults, False) 
        End If
        if ( winProps.DV9_FrameWidthValue > 91.625 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 102.625) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 7693
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78885, fltFormulaResults, False) 
        End If
        ' Example: a width of 110 passes both 110 > 102.625 and 110 <= 122.125, so Base Price
        ' becomes 8658; a width past 122.125 gets no Base Price here.
        if ( winProps.DV9_FrameWidthValue > 102.625 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 122.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 8658
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78886, fltFormulaResults, False) 
        End If
    End Sub

    ''' <summary>
    ''' Width table for product type 26. It uses the same 116.4375 and 138.4375 cut points as
    ''' GeneratePriceMods_PB9_R77802 but with amounts 8533 and 9077.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77799(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        dim fltFormulaResults as single
        dim fltTempVal as single
        if ( winProps.DV9_FrameWidthValue > 0.00 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 116.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 8533
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78892, fltFormulaResults, False) 
        End If
        if ( winProps.DV9_FrameWidthValue > 116.4375 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 138.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            fltTempVal = 0.0
            fltTempVal += 9077
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 78893, fltFormulaResults, False) 
        End If
    End Sub

    ''' <summary>
    ''' Applies only to product type 24 and hands off to GeneratePriceMods_PB9_R77876; any other
    ''' type returns without touching winPMC.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77041(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        if winProps.iPType = CType(24,ProductTypes) then
            GeneratePriceMods_PB9_R77876(wsProps, winProps, gaProps, winPMC, iUnit)
        end if
    End Sub

    ''' <summary>
    ''' Chooses a height-based Base Price table by width, then checks the lock answers separately.
    ''' The two width tests exclude each other and together cover widths above 0 up to 70.375, so a
    ''' wider unit reaches neither table.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77876(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        if ( winProps.DV9_FrameWidthValue <= 59.375 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue > 0.00) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            GeneratePriceMods_PB9_R77877(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        if ( winProps.DV9_FrameWidthValue > 59.375 ) AndAlso (IsVisible(winProps.D9_FrameWidthFree) )  AndAlso(winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree) ) then
            GeneratePriceMods_PB9_R77878(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Runs whatever the width is. A Mortise One Point lock with No Key Lock, with both
        ' questions passing IsVisible, records a Mortise No Keylock modifier of 0 and logs it.
        if ( winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point" ) AndAlso (IsVisible(winProps.Q14_Hardware_LockType) )  AndAlso(winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption) ) then
            dim fltFormulaResults as single
            dim fltTempVal as single
            fltTempVal = 0.0
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Mortise No Keylock", fltTempVal)
            AddPricingHistory("Mortise No Keylock", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 79122, fltFormulaResults, False) 
        End If
    End Sub

    ''' <summary>
    ''' Height table for widths up to 59.375. Both branches need a height of at most 81.1875 and
    ''' differ only in the jamb depth answer, so at most one fires; a taller frame or any other
    ''' depth sets no Base Price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77877(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        dim fltFormulaResults as single
        dim fltTempVal as single
        ' AndAlso binds tighter than OrElse, so this reads as (height ok and depth "7 1/4"") or
        ' (height ok and depth "6 5/8""), and both depths price at 2955. The doubled quote is VB's
        ' escape for a literal inch mark inside the string.
        if ( winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse(winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") then
            fltTempVal = 0.0
            fltTempVal += 2955
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 79125, fltFormulaResults, False) 
        End If
        ' The depths "5 3/8"" and "5 1/2"" get the lower amount here, 2871.
        if ( winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse(winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") then
            fltTempVal = 0.0
            fltTempVal += 2871
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 79126, fltFormulaResults, False) 
        End If
    End Sub

    ''' <summary>
    ''' Height table for widths above 59.375 up to 70.375. It uses the same height limit and depth
    ''' pairs as GeneratePriceMods_PB9_R77877, with 3001 for the 5 3/8 and 5 1/2 pair and 3089 for
    ''' the 7 1/4 and 6 5/8 pair.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77878(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        dim fltFormulaResults as single
        dim fltTempVal as single
        ' Example: a height of 80 with depth "5 1/2"" fails the first group only on depth, passes
        ' the second and sets Base Price to 3001.
        if ( winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse(winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") then
            fltTempVal = 0.0
            fltTempVal += 3001
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 79123, fltFormulaResults, False) 
        End If
        if ( winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse(winProps.DV3_FrameHeightValue <= 81.1875 ) AndAlso (IsVisible(winProps.D3_FrameHeightFree) )  AndAlso(winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") then
            fltTempVal = 0.0
            fltTempVal += 3089
            fltFormulaResults = fltTempVal
            winPMC.SetPriceModValue("Base Price", fltTempVal)
            AddPricingHistory("Base Price", fltTempVal, iUnit, -1.0, -1, -1.0, "=", 79124, fltFormulaResults, False) 
        End If
    End Sub

    ''' <summary>
    ''' Dispatches paint pricing by the Q48 answer and by whether the chosen color code starts with
    ''' "ST-", then may double the mortise handle paint modifier. The first six tests form pairs,
    ''' without and with the prefix, for one-side, same-color and different-color paint.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77093(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit as Integer) 
        ' Not (Not empty AndAlso starts with "ST-") holds when the color answer is null, empty or
        ' lacks the prefix. The prefix check ignores case, so "st-" counts as the prefix too.
        ' Either the Interior arm or the Exterior arm is enough.
        if ( winProps.QV48_ColorFinish_PaintAnswer = "Interior" ) AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) )  AndAlso Not (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q49_ColorFinish_InteriorColor) ) OrElse(winProps.QV48_ColorFinish_PaintAnswer = "Exterior" ) AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) )  AndAlso Not (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q50_ColorFinish_ExteriorColor) ) then
            GeneratePriceMods_PB9_R77225(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Same color on both sides, checked against the shared Q52 color answer rather than Q49 or
        ' Q50.
        if ( winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" ) AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) )  AndAlso Not (Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q52_ColorFinish_PaintColor) ) then
            GeneratePriceMods_PB9_R77226(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Both the exterior and the interior answers must lack the "ST-" prefix. A unit with one
        ' prefixed side fails here and is taken by the Different test further down instead.
        if ( winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" ) AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) )  AndAlso Not (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q50_ColorFinish_ExteriorColor) )  AndAlso Not (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q49_ColorFinish_InteriorColor) ) then
            GeneratePriceMods_PB9_R77227(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Mirror of the first test with the prefix required, so at most one of the two fires for a
        ' unit.
        if ( winProps.QV48_ColorFinish_PaintAnswer = "Interior" ) AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) )  AndAlso (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q49_ColorFinish_InteriorColor) ) OrElse(winProps.QV48_ColorFinish_PaintAnswer = "Exterior" ) AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) )  AndAlso (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q50_ColorFinish_ExteriorColor) ) then
            GeneratePriceMods_PB9_R77228(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Mirror of the same-color test, with the "ST-" prefix required on Q52.
        if (Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q52_ColorFinish_PaintColor) )  AndAlso(winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) ) then
            GeneratePriceMods_PB9_R77229(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' By precedence this is (Different and interior starts with "ST-") or (exterior starts
        ' with "ST-" and Different), each with its visibility checks, so one prefixed side is
        ' enough.
        if ( winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" ) AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) )  AndAlso (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q49_ColorFinish_InteriorColor) )  OrElse (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso (IsVisible(winProps.Q50_ColorFinish_ExteriorColor) )  AndAlso(winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(winProps.Q48_ColorFinish_Paint) ) then
            GeneratePriceMods_PB9_R77230(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Precedence makes this type 26 OrElse (type 25 AndAlso the Left & Right Operating Panels
        ' answer, visible). A type 26 unit therefore doubles whatever its panel answer is.
        if winProps.iPType = CType(26,ProductTypes) OrElse(winProps.iPType = CType(25,ProductTypes) ) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) ) then
            dim fltFormulaResults as single
            dim fltTempVal as single
            fltTempVal = 0.0
            ' The factor 2 is saved as fltFormulaResults before the multiply, so history records
            ' the multiplier while fltTempVal ends up as the product.
            fltTempVal += 2
            fltFormulaResults = fltTempVal
            ' Reads the modifier only after the paint branches above have run, so it scales
            ' whatever winPMC holds at this point; for example, a stored 150 becomes 300.
            fltTempVal *= winPMC.GetPriceModValue("Paint - Mortaise Handle")
            winPMC.SetPriceModValue("Paint - Mortaise Handle", fltTempVal)
            ' The "x" tag, with the factor as formula result, distinguishes this scaling entry
            ' from the "=" assignments elsewhere.
            AddPricingHistory("Paint - Mortaise Handle", fltTempVal, iUnit, -1.0, -1, -1.0, "x", 81832, fltFormulaResults, False) 
        End If
    End Sub

End Class
