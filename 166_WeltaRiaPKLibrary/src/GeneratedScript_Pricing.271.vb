' Sets the "Base Price" price mod for one PB9 window unit by walking a tree of condition methods
' down to leaf methods, each holding a two-entry price table. GeneratePriceMods_PB9_R77278 checks
' frame height and the operating-panel answer, then hands off to one of two width-band
' dispatchers. Each dispatcher picks at most one leaf by frame width. GeneratePriceMods_PB9_R77279
' is a separate width dispatcher with its own two leaves. Every leaf picks a price by jamb depth
' answer, writes it to winPMC and logs an AddPricingHistory entry; wsProps and gaProps are passed
' along but never read here.
Imports System.Math
Imports WeltaRia.PKLibrary.PricingConstants
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Price Mods for PB9 "
    ''' <summary>
    ''' Routes a unit to a width dispatcher by operating-panel layout. Side-operating answers go to
    ''' R77785 and center-panel answers go to R77786. The answers are compared as exact strings, and
    ''' no string appears in both tests. So at most one dispatcher runs per call, and any other
    ''' answer (including a different spelling or case) sets no base price here.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77278(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Every OrElse arm repeats the same height and visibility checks. So the test reduces to
        ' four conditions: height at most 81.188, the D3 height question visible, the Q6 panel
        ' question visible, and an answer of one of the three side-operating strings. A height of
        ' exactly 81.188 passes; a height of 81.2 or a hidden question sends nothing onward.
        If ((winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) OrElse ((winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) OrElse ((winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) Then
            Call GeneratePriceMods_PB9_R77785(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The two center-panel answers share the same height and visibility test as above. They
        ' lead to a dispatcher whose width bands sit slightly higher.
        If ((winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) OrElse ((winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) Then
            Call GeneratePriceMods_PB9_R77786(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits side-operating units into four width bands: (0, 87.6875], (87.6875, 104.1875],
    ''' (104.1875, 123.6875] and (123.6875, 140]. Each lower bound is exclusive and each upper bound
    ''' inclusive, so the bands never overlap. A width of 0 or less, above 140, or with the D9 width
    ''' question hidden calls no leaf.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77785(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 87.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77787(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A boundary width belongs to the lower band. For example, exactly 104.1875 fails this
        ' test's upper bound check for R77789 and lands here in R77788.
        If winProps.DV9_FrameWidthValue <= 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 87.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77788(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue <= 123.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77789(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The widest band stops at 140. A side-operating unit wider than that gets no base price
        ' from this branch.
        If winProps.DV9_FrameWidthValue > 123.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 140! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77790(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for side-operating widths up to 87.6875. It chooses between two prices by jamb depth
    ''' and writes "Base Price" once at most.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77787(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' dUnroundedTotal only mirrors dBasicPrice, because no rounding or adjustment happens in
        ' these leaves. Both values go to the history entry.
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        ' The shallower jamb depths share one price. A jamb answer that matches neither this test
        ' nor the next leaves "Base Price" unset by this method.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' The price is reset to zero and then the table value is added. So the result is
            ' exactly the constant: 0 + 3712 = 3712.
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 3712!
            dUnroundedTotal = dBasicPrice
            ' This writes under the fixed key "Base Price". The two jamb tests use distinct
            ' strings, so only one of them can write per call.
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            ' The history entry records the label, the value, the unit index, three -1 arguments,
            ' the "=" string and the rule number 78860. The same price in R77791 is logged under a
            ' different rule number, so the history shows which branch produced it.
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78860, dUnroundedTotal, False)
        End If
        ' The deeper jamb depths cost 98 more in this band: 3810 − 3712 = 98.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 3810!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78861, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for side-operating widths over 87.6875 up to 104.1875. Tracing one case: a width of 100
    ''' with answer "Left Operating Panel (Exterior View 3LITE)" and jamb "6 5/8"" reaches here and
    ''' gets 4089 under rule 78863.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77788(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 3981!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78862, dUnroundedTotal, False)
        End If
        ' In this band the deeper jamb adds 108: 4089 − 3981 = 108.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 4089!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78863, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for side-operating widths over 104.1875 up to 123.6875. It follows the same two-price
    ''' pattern with rule numbers 78864 and 78865.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77789(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 4623!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78864, dUnroundedTotal, False)
        End If
        ' The deeper jamb again adds 108 here: 4731 − 4623 = 108.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 4731!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78865, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for side-operating widths over 123.6875 up to 140. It holds the highest prices in this
    ''' dispatcher.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77790(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5794!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78866, dUnroundedTotal, False)
        End If
        ' In the widest band the jamb step grows to 128: 5922 − 5794 = 128.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5922!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78867, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Center-panel counterpart of R77785 with shifted band edges: 89.125, 105.625, 125.125 and
    ''' 141.5. A width of 88 shows the difference: with a side-operating answer it reaches R77788
    ''' (3981 for a 5 1/2" jamb), but with "Center Panel Operating Right" it reaches R77791 (3712).
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77786(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 89.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77791(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue <= 105.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 89.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77792(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue <= 125.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 105.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77793(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The top band ends at 141.5, so center-panel units up to 1.5 wider than side-operating
        ' ones still get a price.
        If winProps.DV9_FrameWidthValue <= 141.5! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 125.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77794(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for center-panel widths up to 89.125. It uses the same prices as R77787 (3712 and 3810)
    ''' but logs rule numbers 78874 and 78875.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77791(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 3712!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78874, dUnroundedTotal, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 3810!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78875, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for center-panel widths over 89.125 up to 105.625. It uses prices 3981 and 4089,
    ''' matching R77788, and logs rule numbers 78872 and 78873.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77792(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 3981!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78872, dUnroundedTotal, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 4089!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78873, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for center-panel widths over 105.625 up to 125.125. It uses prices 4623 and 4731,
    ''' logged as 78870 and 78871.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77793(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 4623!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78870, dUnroundedTotal, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 4731!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78871, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for center-panel widths over 125.125 up to 141.5. It uses prices 5794 and 5922, logged
    ''' as 78868 and 78869. In this dispatcher the rule numbers count down as the width band grows.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77794(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5794!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78868, dUnroundedTotal, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5922!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78869, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' A separate width dispatcher with two bands, (0, 116.1875] and (116.1875, 138.1875]. Unlike
    ''' R77278, it tests no height or panel answer itself. A width above 138.1875 or a hidden width
    ''' question calls no leaf.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77279(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 116.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77438(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue > 116.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 138.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Call GeneratePriceMods_PB9_R77439(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for widths up to 116.1875 under R77279. It sets 5157 for the shallower jambs and 5265
    ''' for the deeper ones, a step of 108.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77438(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5157!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78341, dUnroundedTotal, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5265!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78342, dUnroundedTotal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for widths over 116.1875 up to 138.1875 under R77279. It lists the jamb strings in the
    ''' reverse order, but OrElse makes that order irrelevant to which price is chosen.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77439(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dUnroundedTotal As Single, dBasicPrice As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5510!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78343, dUnroundedTotal, False)
        End If
        ' The deeper jamb adds 127 here: 5637 − 5510 = 127. Rule 78344 marks this branch in the
        ' history.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBasicPrice = 0.0!
            dBasicPrice = dBasicPrice + 5637!
            dUnroundedTotal = dBasicPrice
            winPMC.SetPriceModValue("Base Price", dBasicPrice)
            Call AddPricingHistory("Base Price", dBasicPrice, iUnit, -1, -1, -1, "=", 78344, dUnroundedTotal, False)
        End If
    End Sub
#End Region

End Class
