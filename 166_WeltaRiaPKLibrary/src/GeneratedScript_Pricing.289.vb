' Works out a window's "Base Price" price modifier by walking a tree of private routines, and
' records each change in the pricing history. Routing routines branch on frame-width bands, the
' glazing-method answer or the product type. Leaf routines overwrite "Base Price" in the shared
' PriceModContainer with a flat amount chosen by frame height, and log an "=" history entry.
' GeneratePriceMods_PB9_R77804 first routes by glazing answer and then adjusts whatever "Base
' Price" holds, so the leaf write must happen before its "x" and "+" steps. Every routine takes
' the same five arguments and passes them down unchanged.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Picks one of two flat base prices by frame height: above 81 gives 13372, and 81 or below
    ''' gives 7561, so a height of exactly 81 takes the lower price. The two tests exclude each
    ''' other, so at most one write happens. If D3_FrameHeightFree is not visible, neither branch
    ''' runs and "Base Price" keeps whatever value it already had.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77837(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            ' The amount is built by adding a constant to zero, and fOrigPrice keeps that operand
            ' for the history call. For an "=" entry the operand and the resulting price are the
            ' same number.
            Dim fPrice As Single = 0.0#
            fPrice += 13372
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            ' The "=" operator marks an absolute set rather than an adjustment. The numeric
            ' argument is different in every branch, so each history row can be traced back to the
            ' branch that wrote it.
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78931, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 7561
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78932, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Same height split as the routine above, at a threshold of 81, with different amounts: above
    ''' 81 gives 12061, and 81 or below gives 6813.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77838(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 12061
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78937, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 6813
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78938, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Routes by frame width into one of two glazing routers, using the bands (0, 114.5] and
    ''' (114.5, 138.25]. A width of 0 or less, a width above 138.25, or a hidden D9_FrameWidthFree
    ''' calls nothing, so no base price is set here.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77807(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue <= 114.5 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' Example: a width of 100 passes the outer test (100 <= 114.5) and the inner test (100
            ' > 0), so R77868 runs. The second block's inner test (100 > 114.5) then fails, so
            ' only one router runs.
            If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77868(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If

        If winProps.DV9_FrameWidthValue <= 138.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' A width of exactly 114.5 fails this inner test and belongs to the first band only. A
            ' width of 114.6 lands here and goes to R77869.
            If winProps.DV9_FrameWidthValue > 114.5 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77869(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends the narrower width band to a height-priced leaf chosen by the glazing-method answer.
    ''' All three tests compare the same string, so at most one leaf runs. An answer outside the
    ''' seven listed values, or a hidden question, sets no price.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77868(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77870(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77871(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' In VB, AndAlso binds tighter than OrElse, so each answer is paired with its own
        ' visibility check. These five answers all share the same pricing in R77872.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77872(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for single glazing in the narrower band: above 81 in height gives 10790, and 81 or
    ''' below gives 6086.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77870(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 10790
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79052, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 6086
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79053, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for thermo glazing on both sides in the narrower band: above 81 gives 13794, and 81 or
    ''' below gives 7424.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77871(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 13794
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79060, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 7424
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79061, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the five mixed or one-side answers in the narrower band. The lower branch is tested
    ''' first here, but the two tests exclude each other, so the order does not change the result:
    ''' 81 or below gives 6689, and above 81 gives 11846.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77872(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 6689
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79056, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 11846
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79057, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Does the same job as R77868 for the (114.5, 138.25] width band. The five-answer group lists
    ''' its strings in a different order, but it holds the same set of answers, so routing matches
    ''' the narrower band.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77869(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77873(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77874(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77875(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for single glazing in the wider band: 81 or below gives 6370, and above 81 gives 11287.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77873(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 6370
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79054, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 11287
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79055, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for thermo glazing on both sides in the wider band: 81 or below gives 7737, and above
    ''' 81 gives 13681.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77874(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 7737
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79062, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 13681
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79063, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the five mixed or one-side answers in the wider band: 81 or below gives 6970, and
    ''' above 81 gives 12338.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77875(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 6970
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79058, fOrigPrice, False)
        End If
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 12338
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 79059, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Sets the base price by glazing answer and then adjusts it in a fixed order: an optional 0.95
    ''' multiplier first, then a fixed 113 added on every call. Both adjustments read the current
    ''' "Base Price", so they depend on the routing step above having already written it.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77804(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77795(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
            OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            ' Covers the six glazing answers other than thermo on both sides. Together with the
            ' test above, these are the seven answers used in this class.
            GeneratePriceMods_PB9_R77796(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Applies only when iSeriesID is 1 and the answer is "Single Exterior & Interior". That
        ' answer is also in the six-answer group above, so R77796 has already run by the time this
        ' multiplier reads "Base Price".
        If winProps.iSeriesID = 1 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            Dim fPrice As Single = 0.0#
            fPrice += 0.95F
            Dim fOrigPrice As Single = fPrice
            ' The multiplier is turned into a price by multiplying it with the stored base.
            ' Example: a stored 10000 becomes 9500, and the history then logs 9500 as the price
            ' and 0.95 as the operand, marked "x".
            fPrice *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 78876, fOrigPrice, False)
        End If

        ' The condition is always true, so 113 is added on every call. Because this step runs
        ' after the multiplier, the 113 is not discounted: 9500 + 113 = 9613, whereas adding first
        ' would give (10000 + 113) × 0.95 = 9607.35.
        If True Then
            Dim fPrice As Single = 0.0#
            fPrice += 113
            Dim fOrigPrice As Single = fPrice
            fPrice += winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "+", 78877, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Routes the thermo-on-both-sides case by product type to a width-banded leaf. Each test
    ''' compares the same iPType value, so at most one leaf runs. Any other product type leaves
    ''' "Base Price" untouched before R77804 adjusts it.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77795(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.iPType = WeltaRia.ProductTypes.Casement Then
            GeneratePriceMods_PB9_R77800(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = WeltaRia.ProductTypes.Botox Then
            GeneratePriceMods_PB9_R77801(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = WeltaRia.ProductTypes.DH Then
            GeneratePriceMods_PB9_R77802(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Casement leaf that sets a flat base price by frame width in three bands: (0, 59.375] gives
    ''' 4983, (59.375, 70.375] gives 5454, and (70.375, 83.375] gives 6473. A width above 83.375, or
    ''' a hidden width, writes nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77800(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The visibility check appears twice in the condition, but the result is the same as
        ' checking it once. Example: a width of 65 fails this test and passes the next one, giving
        ' 5454, while a width of exactly 59.375 still takes 4983.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 4983
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78878, fOrigPrice, False)
        End If
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 5454
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78879, fOrigPrice, False)
        End If
        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 6473
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78880, fOrigPrice, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the Botox product type that uses wider bands: (0, 91.625] gives 8163, (91.625,
    ''' 102.625] gives 8766, and (102.625, 122.125] gives 9869. A width above 122.125 sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77801(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 91.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 8163
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78881, fOrigPrice, False)
        End If
        If winProps.DV9_FrameWidthValue > 91.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 102.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 8766
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78882, fOrigPrice, False)
        End If
        ' Example: a width of 110 is above 102.625 and no more than 122.125, so the base price
        ' becomes 9869 and is logged as an "=" entry.
        If winProps.DV9_FrameWidthValue > 102.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 122.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim fPrice As Single = 0.0#
            fPrice += 9869
            Dim fOrigPrice As Single = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78883, fOrigPrice, False)
        End If

    End Sub
End Class
