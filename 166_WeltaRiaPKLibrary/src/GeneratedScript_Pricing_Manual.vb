' Chooses a fixed base price for one window unit by walking a decision tree: product type, then
' (for one type) the operating-panel answer, then a frame-width band, then a frame-height band,
' then the base jamb depth answer. Each leaf resets a local tally, writes it into winPMC under
' "Base Price" and records the same value with AddPricingHistory under an id unique to that leaf.
' Every branch is a separate If with an exact or banded test, so at most one leaf fires per call,
' and input matching no branch leaves winPMC unchanged. wsProps and gaProps are passed down
' unchanged and no method here reads them.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Generation"
    ''' <summary>
    ''' Entry point that dispatches on winProps.iPType. The three tests are independent Ifs, but
    ''' iPType holds one value, so at most one sub-tree runs; any other product type adds no price
    ''' here.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77294(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (winProps.iPType = ProductTypes.G_771_SL18) Then
            GeneratePriceMods_PB9_R77393(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.G_771SW_SL18) Then
            GeneratePriceMods_PB9_R77394(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.G_351SW_SERIES1OX1_SL18) Then
            GeneratePriceMods_PB9_R77395(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Splits on frame width into four adjacent bands: (0, 59.375], (59.375, 70.375], (70.375,
    ''' 83.375] and (83.375, 94.25]. Each band is open below and closed above, so a boundary value
    ''' goes to the lower band. For example, 70.375 fails "&gt; 70.375" and goes to R77406, not
    ''' R77407. A width of 0 or less, a width above 94.25, or a D9_FrameWidthFree that is not
    ''' visible matches no band, and no base price is set.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77393(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The visibility test appears in both halves of the condition; it is the same call, so the
        ' result equals one IsVisible check ANDed with the two bounds.
        If ((winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77405(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77406(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77407(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77408(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Splits the narrowest width band on frame height at 81.1875: values up to and including
    ''' 81.1875 go to R77401, larger ones to R77402. There is no lower bound, so a height of 0 still
    ''' takes the first branch, provided D3_FrameHeightFree is visible.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77405(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77401(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77402(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for narrow, short frames. Jamb depth "5 3/8" or "5 1/2" gives 1828; "6 5/8" or "7 1/4"
    ''' gives 1911, which is 83 more. The doubled quote in each literal is one inch mark, so the
    ''' answer must match exactly, including that mark. Any other answer sets nothing.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77401(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both amounts are whole numbers well inside the range a Single holds exactly, so no
        ' rounding enters the stored price.
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            ' The tally restarts at 0 in each branch, so the value handed to SetPriceModValue
            ' equals this branch's delta alone, not a running sum.
            dWorkTally = 0

            dWorkDelta = 1828
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            ' The tally and the delta passed here are equal because of the reset above. The id
            ' 78821 tells this outcome apart from the deeper-jamb branch (78822) in the recorded
            ' history.
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78821, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 1911
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78822, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for narrow frames taller than 81.1875. Shallow jamb gives 3521 (id 78823); deep jamb
    ''' gives 3619 (id 78824), 98 more.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77402(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 3521
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78823, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 3619
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78824, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' Same height split at 81.1875 for the (59.375, 70.375] width band: R77403 up to and including
    ''' the threshold, R77404 above it.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77406(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77403(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77404(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for the second width band with short frames. Shallow jamb gives 1970; deep jamb gives
    ''' 2058, 88 more. Ids are 78825 and 78826.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77403(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 1970
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78825, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 2058
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78826, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for the second width band with tall frames. Shallow jamb gives 3815; deep jamb gives
    ''' 3913, 98 more. Ids are 78827 and 78828.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77404(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 3815
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78827, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 3913
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78828, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' The (70.375, 83.375] width band goes straight to a price, with no height split and no check
    ''' that D3_FrameHeightFree is visible. Shallow jamb gives 2533 and deep jamb gives 2631 at any
    ''' height. Ids are 78199 and 78200.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77407(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 2533
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78199, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 2631
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78200, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' Height split for the widest band, (83.375, 94.25]: up to and including 81.1875 goes to
    ''' R77726, above it to R77727.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77408(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77726(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77727(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for the widest band with short frames. Shallow jamb gives 3361 (id 78829); deep jamb
    ''' gives 3459 (id 78830).
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77726(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 3361
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78829, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 3459
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78830, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for the widest band with tall frames, the highest prices in the G_771_SL18 tree.
    ''' Shallow jamb gives 5138 (id 78831); deep jamb gives 5245 (id 78832), 107 more rather than
    ''' the 98 seen in most other leaves.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77727(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 5138
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78831, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 5245
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 78832, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' For G_771SW_SL18, the price first depends on which panel operates. The two side-panel
    ''' answers and "Left &amp; Right Operating Panels" go to R77756, and the two center-panel
    ''' answers go to R77757. If the answer matches none of these, or
    ''' Q6_UnitType_OperatingPanelExteriorView is not visible, no price is set.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77394(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The comparisons are exact string equality, so any change to the answer text, such as the
        ' "(Exterior View 3LITE)" suffix, must be matched here, or the branch silently stops
        ' firing.
        If ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) Then
            GeneratePriceMods_PB9_R77756(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) Then
            GeneratePriceMods_PB9_R77757(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Width bands for the side-operating layouts: (0, 87.6875], (87.6875, 104.1875], (104.1875,
    ''' 123.6875] and (123.6875, 140]. As in the other width split, each upper bound belongs to its
    ''' own band. For example, 104.1875 goes to R77763. Widths of 0 or less, or above 140, set no
    ''' price.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77756(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV9_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77762(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue > 87.6875 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77763(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77764(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue <= 140 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77765(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Height split for the narrowest side-operating band: up to and including 81.1875 goes to
    ''' R77766, above it to R77767.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77762(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77766(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77767(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for narrow, short side-operating units. Shallow jamb gives 3557 (id 79291); deep jamb
    ''' gives 3655 (id 79292).
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77766(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 3557
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 79291, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 3655
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 79292, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for narrow, tall side-operating units. Shallow jamb gives 6341 (id 79293); deep jamb
    ''' gives 6439 (id 79294). The step from short to tall here is 6341 − 3557 = 2784.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77767(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dWorkTally As Single
        Dim dWorkDelta As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            dWorkTally = 0

            dWorkDelta = 6341
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 79293, dWorkDelta, False)

        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dWorkTally = 0

            dWorkDelta = 6439
            dWorkTally += dWorkDelta
            winPMC.SetPriceModValue("Base Price", dWorkTally)
            AddPricingHistory("Base Price", dWorkTally, iUnit, -1, -1, -1, "=", 79294, dWorkDelta, False)

        End If
    End Sub
    ''' <summary>
    ''' Height split for the (87.6875, 104.1875] side-operating band, using the same 81.1875
    ''' threshold: R77768 for heights up to and including it, R77769 above it.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77763(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77768(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree))) Then
            GeneratePriceMods_PB9_R77769(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region




End Class
