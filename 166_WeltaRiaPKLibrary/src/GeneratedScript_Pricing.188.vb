' Computes the "Base Price" entry of a window's PriceModContainer for one price book. It picks a
' frame-height tier, may apply a jamb reduction, and then applies a custom discount and two custom
' multipliers. GeneratePriceMods_PB8_R71002 is the entry point and calls the other methods. It
' runs at most one of three height tiers, each keyed on product type, then runs
' GeneratePriceMods_PB8_R71759 when a standard jamb answer is chosen, and always finishes with the
' discount and multipliers. Every method reads and writes the same "Base Price" value in winPMC,
' so the call order decides the result: tier amounts come first, reductions next, scaling last.
' Each change is logged through AddPricingHistory with an operator symbol, the amount applied and
' the resulting price.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Builds the whole base price for one unit by running the tier, jamb and scaling steps in
    ''' order on winPMC. A product type that matches no branch in a rule method leaves the price
    ''' unchanged by that method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71002(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        ' Holds each running result before it is written back. It is a Single, so all price
        ' arithmetic here is done in single precision after CSng converts the stored value.
        Dim nValue As Single
        ' The three height conditions do not overlap, so at most one tier method runs. A height of
        ' 82.625 falls in this tier, 82.626 through 87.625 in the next, and anything above 87.625
        ' in the last. If the height field is not visible, no tier runs and "Base Price" keeps
        ' whatever value it had on entry.
        If (winProps.DV1_FrameHeightValue <= 82.625 AndAlso IsVisible(winProps.D1_FrameHeightFree)) Then GeneratePriceMods_PB8_R71774(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        ' This tier adds to the current price instead of replacing it, so its result depends on
        ' the value already stored in winPMC.
        If (winProps.DV1_FrameHeightValue > 82.625 AndAlso IsVisible(winProps.D1_FrameHeightFree) AndAlso winProps.DV1_FrameHeightValue <= 87.625 AndAlso IsVisible(winProps.D1_FrameHeightFree)) Then GeneratePriceMods_PB8_R71783(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.DV1_FrameHeightValue > 87.625 AndAlso IsVisible(winProps.D1_FrameHeightFree)) Then GeneratePriceMods_PB8_R71797(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        ' The reduction runs when any one of the four answers matches exactly and its question is
        ' visible. The comparison is on the full answer text, including the inch mark and wording,
        ' so changed wording skips the reduction silently. It runs after the tier so the
        ' subtraction applies to the tier's result.
        If (winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth)) OrElse (winProps.QV3_Frame_BaseJambDepthAnswer = "5 3/8""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth)) OrElse (winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth)) OrElse (winProps.QV4_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth)) Then GeneratePriceMods_PB8_R71759(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        ' This block runs on every call and must stay last, because both multipliers scale
        ' everything set above.
        If (True) Then
            Dim nCustomValue As Single

            ' The discount is looked up by name using the container and m_iPriceBookID, then
            ' subtracted as current price minus discount.
            nCustomValue = CustomValue("GetSlabBasePriceDiscount", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            nValue = nCustomValue
            nValue = CSng(winPMC.GetPriceModValue("Base Price")) - nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "-", 80795, nCustomValue, False)

            ' The multiplier scales the already discounted price, and the product is then rounded.
            ' Example: a Slider at height 80 with jamb "4 9/16" visible is set to 3443, reduced by
            ' 171 to 3272, then a discount of 72 gives 3200. A multiplier of 1.1 then gives 3520,
            ' and a second multiplier of 1 leaves 3520.
            nCustomValue = CustomValue("GetSlabBasePriceMultiplier", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            nValue = nCustomValue
            nValue *= CSng(winPMC.GetPriceModValue("Base Price"))
            nValue = Round(nValue, 1, RoundingDirections.StraightFiveUp)
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "x", 80184, nCustomValue, False)

            ' This multiplier applies to the result already rounded above. Because rounding
            ' happens twice, the result can differ from multiplying once by the product of both
            ' multipliers.
            nCustomValue = CustomValue("GetBasePriceMultiplier", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            nValue = nCustomValue
            nValue *= CSng(winPMC.GetPriceModValue("Base Price"))
            nValue = Round(nValue, 1, RoundingDirections.StraightFiveUp)
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "x", 84687, nCustomValue, False)

        End If
    End Sub

    ''' <summary>
    ''' The lowest height tier replaces "Base Price" with a fixed amount for each product type,
    ''' logged with "=". Slider, DoubleHung and Hopper share one amount, and each product type
    ''' matches at most one branch.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71774(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim nValue As Single
        ' The amount applied, passed to the history separately from the resulting price. In this
        ' method the two are equal because the price is replaced.
        Dim nModValue As Single
        If (winProps.iPType = ProductTypes.SwingingPatioDoor) Then 'SwingingPatioDoor
            ' The price starts from zero and the amount is added, so the result is just the
            ' amount. Each branch in these methods repeats this pattern.
            nValue = 0
            nValue += 6886
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71766, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.SliderPatioDoor) Then 'SliderPatioDoor
            nValue = 0
            nValue += 5164
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71767, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.Slider OrElse winProps.iPType = ProductTypes.DoubleHung OrElse winProps.iPType = ProductTypes.Hopper) Then
            nValue = 0
            nValue += 3443
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71768, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.DoubleAndSingleSwing) Then 'DoubleAndSingleSwing
            '$1,478.00=71809/UnitPriceMod/Price
            nValue = 0
            nValue += 1478
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71809, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.CasementSwing) Then 'CasementSwing
            '$1,539.00=71769/UnitPriceMod/Price
            nValue = 0
            nValue += 1539
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71769, nModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' The middle height tier adds a fixed amount for each product type to the current "Base Price"
    ''' and logs it with "+". Example: a SliderPatioDoor with 1000 on entry ends at 12799, and the
    ''' history records 11799 as the amount.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71783(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim nValue As Single
        Dim nModValue As Single
        If (winProps.iPType = ProductTypes.CasementSwing) Then 'CasementSwing
            nValue = 0
            nValue += 2299
            ' The amount is captured before the existing price is added, so the history shows the
            ' increment and not the total.
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71785, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.Slider OrElse winProps.iPType = ProductTypes.Hopper OrElse winProps.iPType = ProductTypes.DoubleHung) Then
            nValue = 0
            nValue += 5141
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71786, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.SliderPatioDoor) Then 'SliderPatioDoor
            nValue = 0
            nValue += 11799
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71787, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.SwingingPatioDoor) Then 'SwingingPatioDoor
            nValue = 0
            nValue += 15717
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71788, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.DoubleAndSingleSwing) Then 'DoubleAndSingleSwing
            nValue = 0
            nValue += 2029
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71811, nModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' The top height tier adds a fixed amount for each product type to the current price, like the
    ''' middle tier, except for DoubleAndSingleSwing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71797(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim nValue As Single
        Dim nModValue As Single
        If (winProps.iPType = ProductTypes.CasementSwing) Then 'CasementSwing
            nValue = 0
            nValue += 3420
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71798, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.Slider OrElse winProps.iPType = ProductTypes.Hopper OrElse winProps.iPType = ProductTypes.DoubleHung) Then
            nValue = 0
            nValue += 7649
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71800, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.SliderPatioDoor) Then 'SliderPatioDoor
            nValue = 0
            nValue += 11476
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71801, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.SwingingPatioDoor) Then 'SwingingPatioDoor
            nValue = 0
            nValue += 15303
            nModValue = nValue
            nValue += CSng(winPMC.GetPriceModValue("Base Price"))
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "+", 71802, nModValue, False)
        End If
        ' Unlike the other branches in this method, this one replaces the price with 3268 and logs
        ' "=", so any value present on entry is discarded.
        If (winProps.iPType = ProductTypes.DoubleAndSingleSwing) Then 'DoubleAndSingleSwing
            nValue = 0
            nValue += 3268
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71813, nModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' The jamb reduction subtracts a fixed amount for each product type. It then re-checks the
    ''' same height tiers to set DoubleAndSingleSwing's price, since that type has no subtraction
    ''' branch here. The height sub-methods only touch DoubleAndSingleSwing, so they never undo
    ''' another type's reduction.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71759(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim nValue As Single
        Dim nModValue As Single
        If (winProps.iPType = ProductTypes.CasementSwing) Then 'CasementSwing
            nValue = 0
            nValue += 133
            nModValue = nValue
            ' The order is existing price minus amount. Example: a CasementSwing set to 1539 by
            ' the lowest tier becomes 1406.
            nValue = CSng(winPMC.GetPriceModValue("Base Price")) - nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "-", 71762, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.Slider OrElse winProps.iPType = ProductTypes.DoubleHung OrElse winProps.iPType = ProductTypes.Hopper) Then
            nValue = 0
            nValue += 171
            nModValue = nValue
            nValue = CSng(winPMC.GetPriceModValue("Base Price")) - nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "-", 71763, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.SliderPatioDoor) Then 'SliderPatioDoor
            nValue = 0
            nValue += 228
            nModValue = nValue
            nValue = CSng(winPMC.GetPriceModValue("Base Price")) - nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "-", 71764, nModValue, False)
        End If
        If (winProps.iPType = ProductTypes.SwingingPatioDoor) Then 'SwingingPatioDoor
            nValue = 0
            nValue += 323
            nModValue = nValue
            nValue = CSng(winPMC.GetPriceModValue("Base Price")) - nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "-", 71765, nModValue, False)
        End If
        ' These use the same bounds as the entry tiers but run only when the jamb reduction
        ' applies. For DoubleAndSingleSwing at height 80, the entry tier sets 1478 and this call
        ' then overwrites it with 1402.
        If (winProps.DV1_FrameHeightValue <= 82.625 AndAlso IsVisible(winProps.D1_FrameHeightFree)) Then GeneratePriceMods_PB8_R71761(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.DV1_FrameHeightValue <= 87.625 AndAlso IsVisible(winProps.D1_FrameHeightFree) AndAlso winProps.DV1_FrameHeightValue > 82.625 AndAlso IsVisible(winProps.D1_FrameHeightFree)) Then GeneratePriceMods_PB8_R71776(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.DV1_FrameHeightValue > 87.625 AndAlso IsVisible(winProps.D1_FrameHeightFree)) Then GeneratePriceMods_PB8_R71790(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

    ''' <summary>
    ''' For the lowest height tier with a standard jamb, replaces DoubleAndSingleSwing's price with
    ''' 1402. Other product types are left unchanged.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71761(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim nValue As Single
        Dim nModValue As Single
        If (winProps.iPType = ProductTypes.DoubleAndSingleSwing) Then 'DoubleAndSingleSwing
            nValue = 0
            nValue += 1402
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71804, nModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' For the middle height tier with a standard jamb, replaces DoubleAndSingleSwing's price with
    ''' 1953. The middle tier at entry added 2029 to the entry value, and that result is discarded
    ''' here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71776(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim nValue As Single
        Dim nModValue As Single
        If (winProps.iPType = ProductTypes.DoubleAndSingleSwing) Then 'DoubleAndSingleSwing
            nValue = 0
            nValue += 1953
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71806, nModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' For the top height tier with a standard jamb, replaces DoubleAndSingleSwing's price with
    ''' 3192, overwriting the 3268 set by the top tier at entry.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71790(ByVal wrapProps As WrapInfo_PB8, _
                                             ByVal wsProps As WindowSetInfo_PB8, _
                                             ByVal winProps As WindowInfo_PB8, _
                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim nValue As Single
        Dim nModValue As Single
        If (winProps.iPType = ProductTypes.DoubleAndSingleSwing) Then 'DoubleAndSingleSwing
            nValue = 0
            nValue += 3192
            nModValue = nValue
            winPMC.SetPriceModValue("Base Price", nValue)
            AddPricingHistory("Base Price", nValue, iUnit, -1, -1, -1, "=", 71807, nModValue, False)
        End If
    End Sub


End Class
